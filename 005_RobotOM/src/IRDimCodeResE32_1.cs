/*
 * Declares a read-only view of a COM object whose values a caller reads one getter at a time. Each
 * getter is answered by the runtime callable wrapper, which calls into the COM server, so the
 * interface holds no state of its own and every read is a new call across the COM boundary. The 96
 * properties map to vtable slots in the order they are declared and carry consecutive DispIds for
 * the IDispatch side, so position, declared type and DispId together make up the contract with the
 * server. The interface itself sets no required order of calls: any getter can be read at any time
 * once a COM object has been cast to this type.
 */
namespace RobotOM
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// FDual together with FDispatchable marks the interface as reachable both through its vtable
    /// and through IDispatch. No InterfaceType attribute is present, so the runtime treats this
    /// ComImport interface as dual and sends managed calls through the vtable. That is why the
    /// order of members below matters.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
    [Guid("FB61ECEA-0ACB-4320-9A85-841655612006")]
    [ComImport()]
    public interface IRDimCodeResE32_1
    {

        /// <summary>
        /// DispIds start at 1610743808 here and rise by exactly one per property, ending at
        /// 1610743903 on BuckParamFiz. That gives 96 consecutive IDs for the 96 properties, and a
        /// caller invoking by DispId reaches the same getter as the vtable only while these stay in
        /// step with the server.
        /// </summary>
        [DispId(1610743808)]
        int IsBuckY
        {
            // The accessor repeats the property's DispId, and the two values are identical in
            // every member of this interface. InternalCall with the Runtime code type means there
            // is no managed body: the runtime supplies an implementation that forwards the call to
            // the COM object.
            [DispId(1610743808)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Like IsBuckY, this returns int rather than bool. The declared type has to match the
        /// four-byte integer the server produces, and this interface gives no meaning to particular
        /// values, so any interpretation as a flag is left to the caller.
        /// </summary>
        [DispId(1610743809)]
        int IsBuckZ
        {
            [DispId(1610743809)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// From here through StrsLftEdgeMZ the getters return double. The interface fixes only the
        /// eight-byte type and checks no unit, sign or range on this side, so whatever the server
        /// returns, NaN or infinity included, reaches the caller as is.
        /// </summary>
        [DispId(1610743810)]
        double StrsShearY
        {
            [DispId(1610743810)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743811)]
        double StrsShearZ
        {
            [DispId(1610743811)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Member order is the vtable layout. Inserting a property above StrsComp would move
        /// StrsComp and every later getter one slot down, so reading StrsComp would invoke whatever
        /// the server keeps in the next slot and return that value instead.
        /// </summary>
        [DispId(1610743812)]
        double StrsComp
        {
            [DispId(1610743812)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Every getter returns a value type, so no result is ever null. The only null case is a
        /// null reference to the interface itself, which throws NullReferenceException before
        /// anything reaches the server.
        /// </summary>
        [DispId(1610743813)]
        double StrsTens
        {
            [DispId(1610743813)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743814)]
        double StrsUprEdgeMY
        {
            [DispId(1610743814)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743815)]
        double StrsRgtEdgeMZ
        {
            [DispId(1610743815)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743816)]
        double StrsLowEdgeMY
        {
            [DispId(1610743816)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743817)]
        double StrsLftEdgeMZ
        {
            [DispId(1610743817)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// ClassOfSect and the four ClassOfSectElem getters after it return int. Declaring any of
        /// them as double would make the wrapper expect eight bytes where the server supplies four,
        /// so the number read would not be the one the server produced.
        /// </summary>
        [DispId(1610743818)]
        int ClassOfSect
        {
            [DispId(1610743818)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743819)]
        int ClassOfSectElem1
        {
            [DispId(1610743819)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743820)]
        int ClassOfSectElem2
        {
            [DispId(1610743820)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743821)]
        int ClassOfSectElem3
        {
            [DispId(1610743821)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743822)]
        int ClassOfSectElem4
        {
            [DispId(1610743822)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// This group of getters named with Slend also returns doubles, each through its own call
        /// into the server. A calculation that uses one of them several times should read it once
        /// into a local rather than assume that two reads give the same value if the server's state
        /// changes in between.
        /// </summary>
        [DispId(1610743823)]
        double WebSlend
        {
            [DispId(1610743823)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743824)]
        double WebSlend1
        {
            [DispId(1610743824)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743825)]
        double UppFlanSlend
        {
            [DispId(1610743825)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743826)]
        double LowFlanSlend1
        {
            [DispId(1610743826)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743827)]
        double LowFlanSlend2
        {
            [DispId(1610743827)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743828)]
        double BuckSLendLamy
        {
            [DispId(1610743828)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743829)]
        double BuclSlendLamz
        {
            [DispId(1610743829)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743830)]
        double BuckRelSlendLaby
        {
            [DispId(1610743830)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743831)]
        double BuckRelSlendLabz
        {
            [DispId(1610743831)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743832)]
        double LatBuckSlendLamlt
        {
            [DispId(1610743832)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// A read that fails on the server side throws at the call site. Code reading many getters
        /// in a row stops at the first failure, and values already read stay in the caller's
        /// locals.
        /// </summary>
        [DispId(1610743833)]
        double MaxBuckSlend
        {
            [DispId(1610743833)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// BuckParamKy and BuckParamKz form one of several pairs named with Y and Z endings,
        /// sitting next to each other with the adjacent DispIds 1610743834 and 1610743835. Moving
        /// either one changes both its slot and the ordering of the IDs.
        /// </summary>
        [DispId(1610743834)]
        double BuckParamKy
        {
            [DispId(1610743834)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743835)]
        double BuckParamKz
        {
            [DispId(1610743835)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743836)]
        double LatBuckParamKlt
        {
            [DispId(1610743836)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743837)]
        double PlastAxForcStrenNplrd
        {
            [DispId(1610743837)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743838)]
        double TensStrenNurd
        {
            [DispId(1610743838)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743839)]
        double PlastTensStrenNtrd
        {
            [DispId(1610743839)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743840)]
        double PlastCompStrenNcrd
        {
            [DispId(1610743840)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743841)]
        double BuckStrenNbyrd
        {
            [DispId(1610743841)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743842)]
        double BuckStrenNbzrd
        {
            [DispId(1610743842)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743843)]
        double OverallBuckStrenNbrd
        {
            [DispId(1610743843)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743844)]
        double LatBuckLengthLd
        {
            [DispId(1610743844)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// LatBuckParamLd returns int while LatBuckLengthLd just above returns double, so the two
        /// must be read as different types even though both names end in Ld.
        /// </summary>
        [DispId(1610743845)]
        int LatBuckParamLd
        {
            [DispId(1610743845)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743846)]
        double InteractParamAlfa
        {
            [DispId(1610743846)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743847)]
        double InteractParamBeta
        {
            [DispId(1610743847)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743848)]
        double LatBuckParamC1
        {
            [DispId(1610743848)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743849)]
        double LatBuckParamC2
        {
            [DispId(1610743849)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743850)]
        double WarpingConstantIw
        {
            [DispId(1610743850)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743851)]
        double TorsMomInertIt
        {
            [DispId(1610743851)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743852)]
        double InteractParamMiy
        {
            [DispId(1610743852)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743853)]
        double InteractParamMiz
        {
            [DispId(1610743853)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743854)]
        double InteractParamMilt
        {
            [DispId(1610743854)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// The ten getters from here through ReducMomStrenMvzrd, DispIds 1610743855 to 1610743864,
        /// come as five Y/Z pairs and all return double. Reordering them within the group would
        /// rebind each moved name to another slot without any compile error.
        /// </summary>
        [DispId(1610743855)]
        double PlastMomStrenMplyrd
        {
            [DispId(1610743855)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743856)]
        double PlastMomStrenMplzrd
        {
            [DispId(1610743856)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743857)]
        double ElastMomStrenMelyrd
        {
            [DispId(1610743857)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743858)]
        double ElastMomStrenMelzrd
        {
            [DispId(1610743858)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743859)]
        double ReducMomStrenMcyrd
        {
            [DispId(1610743859)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743860)]
        double ReducMomStrenMczrd
        {
            [DispId(1610743860)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743861)]
        double ReducMomStrenMnyrd
        {
            [DispId(1610743861)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743862)]
        double ReducMomStrenMnzrd
        {
            [DispId(1610743862)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743863)]
        double ReducMomStrenMvyrd
        {
            [DispId(1610743863)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743864)]
        double ReducMomStrenMvzrd
        {
            [DispId(1610743864)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743865)]
        double LatBuckMomStrenmbrd
        {
            [DispId(1610743865)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743866)]
        double EffectiveMomenMeff
        {
            [DispId(1610743866)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743867)]
        double CritMomenMcr
        {
            [DispId(1610743867)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743868)]
        double ShearStrenTplyrd
        {
            [DispId(1610743868)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743869)]
        double ShearStrenTplzrd
        {
            [DispId(1610743869)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743870)]
        double BuckCoeffXy
        {
            [DispId(1610743870)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743871)]
        double BuckCoeffXz
        {
            [DispId(1610743871)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743872)]
        double BuckCoeffMinXi
        {
            [DispId(1610743872)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743873)]
        double LatBuckParamFilt
        {
            [DispId(1610743873)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743874)]
        double LatBuckCoeffXlt
        {
            [DispId(1610743874)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Managed calls through this interface bind by slot position, not by the C# property name.
        /// A C# name therefore affects only the callers compiled against it, while the position
        /// decides which server getter runs.
        /// </summary>
        [DispId(1610743875)]
        double LaodLevel
        {
            [DispId(1610743875)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// The three MaterCoeffGamma getters carry DispIds 1610743876, 1610743877 and 1610743878 in
        /// the order 0, 1, 2 of their names. The runtime does not use the digit in a name, only the
        /// slot and the DispId.
        /// </summary>
        [DispId(1610743876)]
        double MaterCoeffGamma0
        {
            [DispId(1610743876)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743877)]
        double MaterCoeffGamma1
        {
            [DispId(1610743877)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743878)]
        double MaterCoeffGamma2
        {
            [DispId(1610743878)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743879)]
        double CompParamBetaA
        {
            [DispId(1610743879)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743880)]
        double LatBuckParamBetaW
        {
            [DispId(1610743880)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743881)]
        double BendParamBetMy
        {
            [DispId(1610743881)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743882)]
        double BendParamBetaMz
        {
            [DispId(1610743882)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743883)]
        double BendParamBetaMlty
        {
            [DispId(1610743883)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743884)]
        double BendParamBetaMltz
        {
            [DispId(1610743884)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743885)]
        double MomStrengthMpzEuro
        {
            [DispId(1610743885)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743886)]
        double MaterialCapacityFy
        {
            [DispId(1610743886)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// ElastSectModulWyel through PlastSectModulWzpl alternate Elast and Plast, first for Y and
        /// then for Z, before the two Eff getters. Grouping them differently for readability would
        /// move slots and change which server getter each name reaches.
        /// </summary>
        [DispId(1610743887)]
        double ElastSectModulWyel
        {
            [DispId(1610743887)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743888)]
        double PlastSectModulWypl
        {
            [DispId(1610743888)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743889)]
        double ElastSectModulWzel
        {
            [DispId(1610743889)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743890)]
        double PlastSectModulWzpl
        {
            [DispId(1610743890)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743891)]
        double EffSectModulWyeff
        {
            [DispId(1610743891)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743892)]
        double EffSectModulWzeff
        {
            [DispId(1610743892)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743893)]
        double EffSectAreaSeff
        {
            [DispId(1610743893)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// After the wrapper has been released, for example through Marshal.FinalReleaseComObject,
        /// any getter here throws InvalidComObjectException.
        /// </summary>
        [DispId(1610743894)]
        double FlangeAreaAf
        {
            [DispId(1610743894)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743895)]
        double FlangeAreaAw
        {
            [DispId(1610743895)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// While a caller holds this interface, the wrapper keeps its COM object alive. Each read
        /// goes to that same object, so a value read later reflects the object's state at the
        /// moment of that read, not when the interface was obtained.
        /// </summary>
        [DispId(1610743896)]
        double AxForceExcentrEny
        {
            [DispId(1610743896)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743897)]
        double AxForcExcentrEnz
        {
            [DispId(1610743897)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// BuckCurveNumbY and BuckCurveNumbZ are declared double, unlike the int ClassOfSect
        /// getters. A caller that uses them as counts or indices must convert them itself and deal
        /// with fractional or NaN results, since nothing here restricts the value.
        /// </summary>
        [DispId(1610743898)]
        double BuckCurveNumbY
        {
            [DispId(1610743898)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743899)]
        double BuckCurveNumbZ
        {
            [DispId(1610743899)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// BuckCurveCoeffAlfy and BuckCurveCoeffAlfz follow the same Y-then-Z order as the curve
        /// getters above them, with DispIds 1610743900 and 1610743901. They too are doubles, read
        /// with no check on this side.
        /// </summary>
        [DispId(1610743900)]
        double BuckCurveCoeffAlfy
        {
            [DispId(1610743900)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743901)]
        double BuckCurveCoeffAlfz
        {
            [DispId(1610743901)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// BuckParamFiz is the last slot, with DispId 1610743903. Appending a getter after it is
        /// the only change that leaves every existing slot where it is, and it works only if the
        /// server exposes a matching member in that next slot.
        /// </summary>
        [DispId(1610743902)]
        double BuckParamFiy
        {
            [DispId(1610743902)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        [DispId(1610743903)]
        double BuckParamFiz
        {
            [DispId(1610743903)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }
    }
}
