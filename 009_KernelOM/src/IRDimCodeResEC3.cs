/*
 * Declares a read-only COM interface through which managed code reads result values from an
 * unmanaged object, 102 properties in all, each a getter returning either an int or a double.
 * There is no managed implementation: the runtime builds a wrapper when a COM object is cast to
 * this interface, and every getter call is forwarded to that object. The interface is both dual
 * and dispatchable, so each getter can be reached through its vtable slot or by DISPID through
 * IDispatch. Member order, the GUID and the DISPIDs must all match the unmanaged type library.
 */
namespace KernelOM
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The GUID is the interface ID used in QueryInterface when a COM object is cast to this type.
    /// If it does not match what the object implements, the cast throws InvalidCastException.
    /// TypeLibType 4160 is 0x1000 | 0x40, which is FDispatchable with FDual, so callers may bind
    /// early or late.
    /// </summary>
    [Guid("21F70924-8B6C-470F-A19F-5DC40565936D")]
    [TypeLibType(4160)]
    [ComImport]
    public interface IRDimCodeResEC3
    {
        /// <summary>
        /// For a ComImport interface, declaration order fixes the vtable slot of each getter.
        /// Inserting, removing or reordering members shifts every later slot, and early-bound calls
        /// would then reach the wrong unmanaged method. New members belong only at the end. The
        /// DISPID is written both on the property and on its getter, so both copies must change
        /// together.
        /// </summary>
        [DispId(0x60020000)]
        int IsBuckY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020000)] get; }

        /// <summary>
        /// DISPIDs rise by exactly one per member, starting at 0x60020000. The position of any
        /// member can be found from the low bits; for example 0x6002000A gives 10, so ClassOfSect
        /// is the eleventh member. No property has a setter, so assigning to any of them does not
        /// compile.
        /// </summary>
        [DispId(0x60020001)]
        int IsBuckZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)] get; }

        [DispId(0x60020002)]
        double StrsShearY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020002)] get; }

        [DispId(0x60020003)]
        double StrsShearZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020003)] get; }

        [DispId(0x60020004)]
        double StrsComp { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020004)] get; }

        [DispId(0x60020005)]
        double StrsTens { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020005)] get; }

        [DispId(0x60020006)]
        double StrsUprEdgeMY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020006)] get; }

        [DispId(0x60020007)]
        double StrsRgtEdgeMZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020007)] get; }

        [DispId(0x60020008)]
        double StrsLowEdgeMY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020008)] get; }

        [DispId(0x60020009)]
        double StrsLftEdgeMZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020009)] get; }

        /// <summary>
        /// This and the four ClassOfSectElem getters that follow return int rather than double. The
        /// int type must stay, because the wrapper marshals the return as a 32-bit integer for this
        /// slot.
        /// </summary>
        [DispId(0x6002000A)]
        int ClassOfSect { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000A)] get; }

        [DispId(0x6002000B)]
        int ClassOfSectElem1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000B)] get; }

        [DispId(0x6002000C)]
        int ClassOfSectElem2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000C)] get; }

        [DispId(0x6002000D)]
        int ClassOfSectElem3 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000D)] get; }

        [DispId(0x6002000E)]
        int ClassOfSectElem4 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000E)] get; }

        /// <summary>
        /// The double getters are marshalled as 64-bit floating-point values. The interface itself
        /// applies no checks for range, sign or NaN, and passes on whatever the unmanaged object
        /// returns.
        /// </summary>
        [DispId(0x6002000F)]
        double WebSlend { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000F)] get; }

        [DispId(0x60020010)]
        double WebSlend1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020010)] get; }

        [DispId(0x60020011)]
        double UppFlanSlend { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020011)] get; }

        [DispId(0x60020012)]
        double LowFlanSlend1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020012)] get; }

        [DispId(0x60020013)]
        double LowFlanSlend2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020013)] get; }

        [DispId(0x60020014)]
        double BuckSLendLamy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020014)] get; }

        [DispId(0x60020015)]
        double BuclSlendLamz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020015)] get; }

        [DispId(0x60020016)]
        double BuckRelSlendLaby { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020016)] get; }

        [DispId(0x60020017)]
        double BuckRelSlendLabz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020017)] get; }

        [DispId(0x60020018)]
        double LatBuckSlendLamlt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020018)] get; }

        [DispId(0x60020019)]
        double MaxBuckSlend { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020019)] get; }

        [DispId(0x6002001A)]
        double BuckParamKy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001A)] get; }

        [DispId(0x6002001B)]
        double BuckParamKz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001B)] get; }

        [DispId(0x6002001C)]
        double LatBuckParamKlt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001C)] get; }

        /// <summary>
        /// The members from here to the end each carry a strict DISPID of 0x6002001D + n.
        /// Late-bound callers that cache DISPIDs by name depend on these values staying fixed.
        /// </summary>
        [DispId(0x6002001D)]
        double PlastAxForcStrenNplrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001D)] get; }

        [DispId(0x6002001E)]
        double TensStrenNurd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001E)] get; }

        [DispId(0x6002001F)]
        double PlastTensStrenNtrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002001F)] get; }

        [DispId(0x60020020)]
        double PlastCompStrenNcrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020020)] get; }

        [DispId(0x60020021)]
        double BuckStrenNbyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020021)] get; }

        [DispId(0x60020022)]
        double BuckStrenNbzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020022)] get; }

        [DispId(0x60020023)]
        double OverallBuckStrenNbrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020023)] get; }

        /// <summary>
        /// LatBuckLengthLd returns double, while the next member, LatBuckParamLd, returns int. The
        /// two names look alike but are separate slots with separate DISPIDs, 0x60020024 and
        /// 0x60020025.
        /// </summary>
        [DispId(0x60020024)]
        double LatBuckLengthLd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020024)] get; }

        /// <summary>
        /// LatBuckParamLd is the last int-typed member. All the members after it return double.
        /// </summary>
        [DispId(0x60020025)]
        int LatBuckParamLd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020025)] get; }

        [DispId(0x60020026)]
        double InteractParamAlfa { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020026)] get; }

        [DispId(0x60020027)]
        double InteractParamBeta { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020027)] get; }

        [DispId(0x60020028)]
        double LatBuckParamC1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020028)] get; }

        [DispId(0x60020029)]
        double LatBuckParamC2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020029)] get; }

        [DispId(0x6002002A)]
        double WarpingConstantIw { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002A)] get; }

        [DispId(0x6002002B)]
        double TorsMomInertIt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002B)] get; }

        [DispId(0x6002002C)]
        double InteractParamMiy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002C)] get; }

        [DispId(0x6002002D)]
        double InteractParamMiz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002D)] get; }

        [DispId(0x6002002E)]
        double InteractParamMilt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002E)] get; }

        [DispId(0x6002002F)]
        double PlastMomStrenMplyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002F)] get; }

        [DispId(0x60020030)]
        double PlastMomStrenMplzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020030)] get; }

        [DispId(0x60020031)]
        double ElastMomStrenMelyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020031)] get; }

        [DispId(0x60020032)]
        double ElastMomStrenMelzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020032)] get; }

        [DispId(0x60020033)]
        double ReducMomStrenMcyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020033)] get; }

        [DispId(0x60020034)]
        double ReducMomStrenMczrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020034)] get; }

        [DispId(0x60020035)]
        double ReducMomStrenMnyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020035)] get; }

        [DispId(0x60020036)]
        double ReducMomStrenMnzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020036)] get; }

        [DispId(0x60020037)]
        double ReducMomStrenMvyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020037)] get; }

        [DispId(0x60020038)]
        double ReducMomStrenMvzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020038)] get; }

        /// <summary>
        /// Calls do not set PreserveSig, so the interop layer checks the HRESULT from each getter.
        /// A failure code surfaces as a managed exception rather than as a return value, so callers
        /// reading many properties in a row should expect any single read to throw.
        /// </summary>
        [DispId(0x60020039)]
        double LatBuckMomStrenmbrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020039)] get; }

        [DispId(0x6002003A)]
        double EffectiveMomenMeff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003A)] get; }

        [DispId(0x6002003B)]
        double CritMomenMcr { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003B)] get; }

        [DispId(0x6002003C)]
        double ShearStrenTplyrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003C)] get; }

        [DispId(0x6002003D)]
        double ShearStrenTplzrd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003D)] get; }

        [DispId(0x6002003E)]
        double BuckCoeffXy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003E)] get; }

        [DispId(0x6002003F)]
        double BuckCoeffXz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003F)] get; }

        [DispId(0x60020040)]
        double BuckCoeffMinXi { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020040)] get; }

        [DispId(0x60020041)]
        double LatBuckParamFilt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020041)] get; }

        [DispId(0x60020042)]
        double LatBuckCoeffXlt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020042)] get; }

        /// <summary>
        /// The name LaodLevel is bound by its DISPID 0x60020043 and its vtable slot 68. Renaming it
        /// in managed code changes neither binding, but late-bound callers that look it up by name
        /// through IDispatch use the unmanaged type library's spelling, not this one.
        /// </summary>
        [DispId(0x60020043)]
        double LaodLevel { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020043)] get; }

        /// <summary>
        /// MaterCoeffGamma0, MaterCoeffGamma1 and MaterCoeffGamma2 are three independent slots at
        /// 0x60020044 to 0x60020046. Nothing here relates their values to one another.
        /// </summary>
        [DispId(0x60020044)]
        double MaterCoeffGamma0 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020044)] get; }

        [DispId(0x60020045)]
        double MaterCoeffGamma1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020045)] get; }

        [DispId(0x60020046)]
        double MaterCoeffGamma2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020046)] get; }

        [DispId(0x60020047)]
        double CompParamBetaA { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020047)] get; }

        [DispId(0x60020048)]
        double LatBuckParamBetaW { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020048)] get; }

        [DispId(0x60020049)]
        double BendParamBetMy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020049)] get; }

        [DispId(0x6002004A)]
        double BendParamBetaMz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004A)] get; }

        [DispId(0x6002004B)]
        double BendParamBetaMlty { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004B)] get; }

        [DispId(0x6002004C)]
        double BendParamBetaMltz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004C)] get; }

        /// <summary>
        /// 0x6002004D minus the 0x60020000 base gives 77, so MomStrengthMpzEuro is the
        /// seventy-eighth member and sits in vtable slot 77 after the IDispatch methods.
        /// </summary>
        [DispId(0x6002004D)]
        double MomStrengthMpzEuro { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004D)] get; }

        [DispId(0x6002004E)]
        double MaterialCapacityFy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004E)] get; }

        [DispId(0x6002004F)]
        double ElastSectModulWyel { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002004F)] get; }

        [DispId(0x60020050)]
        double PlastSectModulWypl { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020050)] get; }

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
        double FlangeAreaAf { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020056)] get; }

        [DispId(0x60020057)]
        double FlangeAreaAw { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020057)] get; }

        [DispId(0x60020058)]
        double AxForceExcentrEny { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020058)] get; }

        [DispId(0x60020059)]
        double AxForcExcentrEnz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020059)] get; }

        /// <summary>
        /// BuckCurveNumbY and BuckCurveNumbZ are declared as double even though their names suggest
        /// a count. Code that treats the result as an index must convert it explicitly.
        /// </summary>
        [DispId(0x6002005A)]
        double BuckCurveNumbY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005A)] get; }

        [DispId(0x6002005B)]
        double BuckCurveNumbZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005B)] get; }

        [DispId(0x6002005C)]
        double BuckCurveCoeffAlfy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005C)] get; }

        [DispId(0x6002005D)]
        double BuckCurveCoeffAlfz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005D)] get; }

        [DispId(0x6002005E)]
        double BuckParamFiy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005E)] get; }

        [DispId(0x6002005F)]
        double BuckParamFiz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002005F)] get; }

        /// <summary>
        /// MaEffRatio and the five PartEffRatio getters occupy the last six slots, 0x60020060 to
        /// 0x60020065. Any new member has to follow them at DISPID 0x60020066 and in the next
        /// vtable slot.
        /// </summary>
        [DispId(0x60020060)]
        double MaEffRatio { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020060)] get; }

        [DispId(0x60020061)]
        double PartEffRatio1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020061)] get; }

        [DispId(0x60020062)]
        double PartEffRatio2 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020062)] get; }

        [DispId(0x60020063)]
        double PartEffRatio3 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020063)] get; }

        [DispId(0x60020064)]
        double PartEffRatio4 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020064)] get; }

        /// <summary>
        /// PartEffRatio5 closes the interface at DISPID 0x60020065, which is 101 past the base,
        /// giving 102 members in all.
        /// </summary>
        [DispId(0x60020065)]
        double PartEffRatio5 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020065)] get; }
    }
}
