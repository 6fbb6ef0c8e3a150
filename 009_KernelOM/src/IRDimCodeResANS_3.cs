/*
 * Declares a read-only COM view of a result object that the .NET runtime reaches through interop
 * and not through managed code. Callers get an object from elsewhere in the program, cast it to
 * this interface, and read 46 get-only properties. Four of the first properties and CalcFNum
 * return int, and all the others return double. No property has a setter, so nothing can be
 * written back through this view. Every getter call crosses into the COM object, so values are
 * read live and not cached on the managed side.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
    /// <summary>
    /// ComImport means the runtime gives no managed body to any member. The Guid is the interface
    /// ID used when a COM object is cast to this type, so changing it makes every such cast fail
    /// with InvalidCastException.
    /// </summary>
    [ComImport]
    [Guid("E9A757E2-2EAA-4E5F-B6AA-96918EEF979D")]
    [TypeLibType(4160)]
    public interface IRDimCodeResANS_3
    {
        /// <summary>
        /// DispIds rise by one per member in declaration order, from 1610743808 here to 1610743853
        /// on the last property. Late-bound callers use these numbers, so the attribute on the
        /// property and the one on its getter must stay equal.
        /// </summary>
        [DispId(1610743808)]
        int IsAnyInstability { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743808)] get; }
        [DispId(1610743809)]
        int IsTensFieldActPerm { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743809)] get; }
        [DispId(1610743810)]
        int IsBuckY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743810)] get; }
        [DispId(1610743811)]
        int IsBuckZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743811)] get; }
        [DispId(1610743812)]
        double CompFlanInerIzc { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743812)] get; }
        [DispId(1610743813)]
        double StrengthTorsTn { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743813)] get; }
        [DispId(1610743814)]
        double UtilFactorH11A { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743814)] get; }
        [DispId(1610743815)]
        double UtilFactorH11B { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743815)] get; }
        [DispId(1610743816)]
        double UtilFactorH12A { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743816)] get; }
        [DispId(1610743817)]
        double UtilFactorH12B { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743817)] get; }
        [DispId(1610743818)]
        double UtilFactorH21 { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743818)] get; }
        [DispId(1610743819)]
        double UtilFactorH36 { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743819)] get; }
        [DispId(1610743820)]
        double UtilFactorShear { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743820)] get; }
        [DispId(1610743821)]
        double RedFactForSlendCompElemQa { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743821)] get; }
        [DispId(1610743822)]
        double RedFactForSlendCompElemQs { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743822)] get; }
        [DispId(1610743823)]
        double WarpingConstCw { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743823)] get; }
        [DispId(1610743824)]
        double MonoSymParamRM { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743824)] get; }
        [DispId(1610743825)]
        double WebPlasFactCompRpc { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743825)] get; }
        [DispId(1610743826)]
        double WebPlasFactTensRpc { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743826)] get; }
        [DispId(1610743827)]
        double BendStrenRedFactRpg { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743827)] get; }
        /// <summary>
        /// The Y and Z variants come in pairs with neighbouring DispIds, and a Y member always
        /// comes before its Z partner. Keep each pair in this order so the slots stay aligned.
        /// </summary>
        [DispId(1610743828)]
        double StrengthFlexYealdMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743828)] get; }
        [DispId(1610743829)]
        double StrengthFlexYealdMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743829)] get; }
        [DispId(1610743830)]
        double StrengthFlexLtbMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743830)] get; }
        [DispId(1610743831)]
        double StrengthFlexLtbdMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743831)] get; }
        [DispId(1610743832)]
        double StrengthFlexFlbMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743832)] get; }
        [DispId(1610743833)]
        double StrengthFlexFlbMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743833)] get; }
        [DispId(1610743834)]
        double StrengthFlexWlbMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743834)] get; }
        [DispId(1610743835)]
        double StrengthFlexWlbMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743835)] get; }
        [DispId(1610743836)]
        double StrengthFlexLlbMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743836)] get; }
        [DispId(1610743837)]
        double StrengthFlexLlbMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743837)] get; }
        [DispId(1610743838)]
        double StrengthFlexLbMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743838)] get; }
        [DispId(1610743839)]
        double StrengthFlexLbMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743839)] get; }
        [DispId(1610743840)]
        double StrengthFlexTfyMnY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743840)] get; }
        [DispId(1610743841)]
        double StrengthFlexTfyMnZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743841)] get; }
        [DispId(1610743842)]
        double AreaShearY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743842)] get; }
        [DispId(1610743843)]
        double AreaShearZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743843)] get; }
        [DispId(1610743844)]
        double ShearCoefCvY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743844)] get; }
        [DispId(1610743845)]
        double ShearCoefCvZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743845)] get; }
        [DispId(1610743846)]
        double ShearWebBuckCoefKvY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743846)] get; }
        [DispId(1610743847)]
        double ShearWebBuckCoefKvZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743847)] get; }
        /// <summary>
        /// CalcFNum is the only int among the doubles in this stretch. Declaring it as double would
        /// read its slot with the wrong type.
        /// </summary>
        [DispId(1610743848)]
        int CalcFNum { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743848)] get; }
        [DispId(1610743849)]
        double StressCritLtb { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743849)] get; }
        [DispId(1610743850)]
        double AlwbCompStressFa { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743850)] get; }
        [DispId(1610743851)]
        double AlwbCompStressFbY { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743851)] get; }
        [DispId(1610743852)]
        double AlwbCompStressFbZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743852)] get; }
        /// <summary>
        /// StiffGap is the last slot and DispId. Only members that the COM type adds after it can
        /// go below without shifting the existing slots.
        /// </summary>
        [DispId(1610743853)]
        double StiffGap { [MethodImpl(MethodImplOptions.InternalCall)][DispId(1610743853)] get; }
    }
}
