/*
 * Declares a read-only COM interop view of an unmanaged object, made of 74 double properties that
 * each have only a getter and no managed body. A caller gets a runtime callable wrapper from
 * elsewhere and casts it to this interface, which makes the runtime query the object for the
 * identifier in the Guid attribute. Each property read then becomes a call into the COM object:
 * early-bound callers reach it through a vtable slot fixed by declaration order, and late-bound
 * callers reach it through the DispId number. Nothing is stored on the managed side, so every read
 * asks the unmanaged object again, and nothing declared here requires members to be read in any
 * particular order.
 */
namespace KernelOM {
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    
    
    /// <summary>
    /// The Guid must equal the interface identifier the unmanaged object answers to in
    /// QueryInterface, or a cast of the wrapper to this type throws InvalidCastException. ComImport
    /// marks the type as implemented outside managed code. TypeLibType 4160 is 4096 + 64, the
    /// FDispatchable and FDual flags of TypeLibTypeFlags. With no InterfaceType attribute the
    /// interface is dual, so IUnknown and IDispatch fill vtable slots 0 to 6 and declared members
    /// start at slot 7.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("820E7536-2E4D-4ED6-B818-F03C9B24F991")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(4160)))]
    public interface IRDimCodeResE32_2 {
        
        /// <summary>
        /// MaEffRatio
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743808)]
        double MaEffRatio {
            // First member: DispId 1610743808 (0x60020000) is the base from which the next 73 ids
            // count up by one each. This getter takes vtable slot 7, straight after the seven
            // IUnknown and IDispatch slots.
            [System.Runtime.InteropServices.DispIdAttribute(1610743808)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio1
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743809)]
        double PartEffRatio1 {
            // Base + 1, slot 8. InternalCall leaves the body to the runtime, which forwards the
            // call to the COM object and hands back its double.
            [System.Runtime.InteropServices.DispIdAttribute(1610743809)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio2
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743810)]
        double PartEffRatio2 {
            // Base + 2, slot 9. No PreserveSig is declared, so a failing HRESULT from the
            // unmanaged getter is raised as a managed exception instead of being returned as a
            // value.
            [System.Runtime.InteropServices.DispIdAttribute(1610743810)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio3
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
        double PartEffRatio3 {
            // Base + 3, slot 10. Only a getter is declared, so assigning to this property does not
            // compile, and this interface offers no way to write the value.
            [System.Runtime.InteropServices.DispIdAttribute(1610743811)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio4
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
        double PartEffRatio4 {
            // Base + 4, slot 11. Reads are not cached, so two reads can return different numbers
            // if the unmanaged object changes the value between them.
            [System.Runtime.InteropServices.DispIdAttribute(1610743812)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio5
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743813)]
        double PartEffRatio5 {
            // Base + 5, slot 12. This closes the run PartEffRatio1 to PartEffRatio5, whose ids
            // 1610743809 to 1610743813 follow their declaration order exactly.
            [System.Runtime.InteropServices.DispIdAttribute(1610743813)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// CompPartElastSectModulWyel
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
        double CompPartElastSectModulWyel {
            // Base + 6, slot 13. Inserting a member above this one would shift this getter to slot
            // 14, and early-bound calls would then read the neighbouring member's value.
            [System.Runtime.InteropServices.DispIdAttribute(1610743814)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// CompPartElastSectModulWzel
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743815)]
        double CompPartElastSectModulWzel {
            // Base + 7, slot 14. This sits directly after the Wyel member; the two differ only in
            // the y/z letter and in their ids, 1610743814 and 1610743815.
            [System.Runtime.InteropServices.DispIdAttribute(1610743815)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio6
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
        double PartEffRatio6 {
            // PartEffRatio6 resumes the series after two other members interrupt it, so its id is
            // base + 8 rather than base + 6, and its slot is 15.
            [System.Runtime.InteropServices.DispIdAttribute(1610743816)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio6Y
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743817)]
        double PartEffRatio6Y {
            // Base + 9, slot 16. The Y and Z variants follow PartEffRatio6 with ids one and two
            // higher than it.
            [System.Runtime.InteropServices.DispIdAttribute(1610743817)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio6Z
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
        double PartEffRatio6Z {
            // Base + 10, slot 17. The property and its getter both carry 1610743818, so any
            // renumbering has to change both attributes together.
            [System.Runtime.InteropServices.DispIdAttribute(1610743818)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio7Y
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
        double PartEffRatio7Y {
            // Base + 11, slot 18. No plain PartEffRatio7 member is declared; the order goes
            // straight from PartEffRatio6Z to this Y variant.
            [System.Runtime.InteropServices.DispIdAttribute(1610743819)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// PartEffRatio7Z
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743820)]
        double PartEffRatio7Z {
            // Base + 12, slot 19. This is the last of the PartEffRatio members in declaration
            // order.
            [System.Runtime.InteropServices.DispIdAttribute(1610743820)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearMaxWebSlendBetaV
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743821)]
        double ShearMaxWebSlendBetaV {
            // Base + 13, slot 20. The value comes back as a double, and the interface sets no
            // range on it.
            [System.Runtime.InteropServices.DispIdAttribute(1610743821)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ProfCodeAct
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743822)]
        double ProfCodeAct {
            // Base + 14, slot 21. It is declared as double like every member here, so any
            // conversion to an integer type is left to the caller.
            [System.Runtime.InteropServices.DispIdAttribute(1610743822)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ProfGroup
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743823)]
        double ProfGroup {
            // Base + 15, slot 22. This is also a double, so an equality test against it compares
            // floating-point values exactly.
            [System.Runtime.InteropServices.DispIdAttribute(1610743823)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearFlanSlendXs
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743824)]
        double ShearFlanSlendXs {
            // Base + 16, slot 23. Early-bound calls ignore this DispId and use the slot, while
            // late-bound calls ignore the slot and use the DispId.
            [System.Runtime.InteropServices.DispIdAttribute(1610743824)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearWebSlendYs
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743825)]
        double ShearWebSlendYs {
            // Base + 17, slot 24. In declaration order it follows ShearFlanSlendXs, one id higher.
            [System.Runtime.InteropServices.DispIdAttribute(1610743825)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffectSectModulWypleff
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743826)]
        double EffectSectModulWypleff {
            // Base + 18, slot 25. Reading it through a wrapper whose COM object has already been
            // released throws instead of returning a value.
            [System.Runtime.InteropServices.DispIdAttribute(1610743826)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffectSectModulWzpleff
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743827)]
        double EffectSectModulWzpleff {
            // Base + 19, slot 26. This is the z counterpart of EffectSectModulWypleff, which sits
            // one id lower.
            [System.Runtime.InteropServices.DispIdAttribute(1610743827)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearCoeffEtaV
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743828)]
        double ShearCoeffEtaV {
            // Base + 20, slot 27. Worked check: 1610743808 + 20 = 1610743828, the number on both
            // attributes.
            [System.Runtime.InteropServices.DispIdAttribute(1610743828)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsShearStressTauTorsY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743829)]
        double TorsShearStressTauTorsY {
            // Base + 21, slot 28. The Y and Z torsion stress members take the adjacent ids
            // 1610743829 and 1610743830.
            [System.Runtime.InteropServices.DispIdAttribute(1610743829)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsShearStressTauTorsZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743830)]
        double TorsShearStressTauTorsZ {
            // Base + 22, slot 29. Swapping this declaration with its Y partner would swap the
            // values early-bound callers get, while late-bound callers would still get the right
            // ones by id.
            [System.Runtime.InteropServices.DispIdAttribute(1610743830)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearExactStressTauY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743831)]
        double ShearExactStressTauY {
            // Base + 23, slot 30. This starts the four ShearExact members, which run to base + 26.
            [System.Runtime.InteropServices.DispIdAttribute(1610743831)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearExactStressTauZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743832)]
        double ShearExactStressTauZ {
            // Base + 24, slot 31. Each read is a separate call across the interop boundary, so
            // code that reads many members pays that cost once per member.
            [System.Runtime.InteropServices.DispIdAttribute(1610743832)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearExactWebAreaAw
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743833)]
        double ShearExactWebAreaAw {
            // Base + 25, slot 32. A negative, infinite or NaN double passes through unchanged,
            // because nothing on the managed side checks it.
            [System.Runtime.InteropServices.DispIdAttribute(1610743833)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearExactFlanArea
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743834)]
        double ShearExactFlanArea {
            // Base + 26, slot 33. This is the last of the four ShearExact members.
            [System.Runtime.InteropServices.DispIdAttribute(1610743834)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearTorsStrenVtyrd
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743835)]
        double ShearTorsStrenVtyrd {
            // Base + 27, slot 34. It forms a y/z pair with ShearTorsStrenVtzrd at base + 28.
            [System.Runtime.InteropServices.DispIdAttribute(1610743835)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearTorsStrenVtzrd
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743836)]
        double ShearTorsStrenVtzrd {
            // Base + 28, slot 35. If the wrapper belongs to another COM apartment, the call can be
            // marshaled across threads before the value returns.
            [System.Runtime.InteropServices.DispIdAttribute(1610743836)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// IsPlastShearAnal
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743837)]
        double IsPlastShearAnal {
            // Base + 29, slot 36. Despite the Is prefix it is declared as double, not bool, so
            // callers test the number itself and no bool marshaling applies.
            [System.Runtime.InteropServices.DispIdAttribute(1610743837)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// ShearMaterialCapacityFs
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743838)]
        double ShearMaterialCapacityFs {
            // Base + 30, slot 37. Worked check: slot = 7 + (1610743838 − 1610743808) = 7 + 30 =
            // 37.
            [System.Runtime.InteropServices.DispIdAttribute(1610743838)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// MaxStrsSig
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743839)]
        double MaxStrsSig {
            // Base + 31, slot 38. This begins a run of seven stress members that ends at
            // EffBendStrsSigEffMzLeft, base + 37.
            [System.Runtime.InteropServices.DispIdAttribute(1610743839)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// MaxEffStrsSigEff
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743840)]
        double MaxEffStrsSigEff {
            // Base + 32, slot 39. It can be read without reading MaxStrsSig first, since the
            // interface imposes no call order between members.
            [System.Runtime.InteropServices.DispIdAttribute(1610743840)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffComprStrsSigEffC
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743841)]
        double EffComprStrsSigEffC {
            // Base + 33, slot 40. It sits between the two Max stress members and the four bending
            // members in both id and slot order.
            [System.Runtime.InteropServices.DispIdAttribute(1610743841)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffBendStrsSigEffMyUpp
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743842)]
        double EffBendStrsSigEffMyUpp {
            // Base + 34, slot 41. The four EffBendStrsSigEff members take offsets 34 to 37 in the
            // order MyUpp, MzRght, MyLow, MzLeft.
            [System.Runtime.InteropServices.DispIdAttribute(1610743842)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffBendStrsSigEffMzRght
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743843)]
        double EffBendStrsSigEffMzRght {
            // Base + 35, slot 42. This is the second of the four bending members, so it is not
            // grouped with its My counterpart by axis.
            [System.Runtime.InteropServices.DispIdAttribute(1610743843)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffBendStrsSigEffMyLow
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743844)]
        double EffBendStrsSigEffMyLow {
            // Base + 36, slot 43. Its id is two above MyUpp because MzRght is declared between
            // them.
            [System.Runtime.InteropServices.DispIdAttribute(1610743844)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// EffBendStrsSigEffMzLeft
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743845)]
        double EffBendStrsSigEffMzLeft {
            // Base + 37, slot 44. This closes the seven-member stress run that started at
            // MaxStrsSig.
            [System.Runtime.InteropServices.DispIdAttribute(1610743845)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckVy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743846)]
        double SecCheckVy {
            // Base + 38, slot 45. This is the first of the seventeen SecCheck members, whose ids
            // run consecutively to base + 54.
            [System.Runtime.InteropServices.DispIdAttribute(1610743846)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckVz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743847)]
        double SecCheckVz {
            // Base + 39, slot 46. It forms a Vy/Vz pair with the member one id lower.
            [System.Runtime.InteropServices.DispIdAttribute(1610743847)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckVyTors
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743848)]
        double SecCheckVyTors {
            // Base + 40, slot 47. The Tors variants follow the plain Vy/Vz pair with ids
            // 1610743848 and 1610743849.
            [System.Runtime.InteropServices.DispIdAttribute(1610743848)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckVzTors
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743849)]
        double SecCheckVzTors {
            // Base + 41, slot 48. This completes the VyTors/VzTors pair.
            [System.Runtime.InteropServices.DispIdAttribute(1610743849)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckExactVy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743850)]
        double SecCheckExactVy {
            // Base + 42, slot 49. The Exact pair comes third among the V members, after the plain
            // and Tors pairs.
            [System.Runtime.InteropServices.DispIdAttribute(1610743850)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckExactVz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743851)]
        double SecCheckExactVz {
            // Base + 43, slot 50. This is the last of the six V members, spanning offsets 38 to
            // 43.
            [System.Runtime.InteropServices.DispIdAttribute(1610743851)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckNt
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743852)]
        double SecCheckNt {
            // Base + 44, slot 51. The Nt/Nc pair follows the V members at offsets 44 and 45.
            [System.Runtime.InteropServices.DispIdAttribute(1610743852)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckNc
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743853)]
        double SecCheckNc {
            // Base + 45, slot 52. Worked check: 1610743808 + 45 = 1610743853.
            [System.Runtime.InteropServices.DispIdAttribute(1610743853)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckMy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743854)]
        double SecCheckMy {
            // Base + 46, slot 53. Each single moment member is followed directly by its combined V
            // variant.
            [System.Runtime.InteropServices.DispIdAttribute(1610743854)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckMyVz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743855)]
        double SecCheckMyVz {
            // Base + 47, slot 54. This is the MyVz variant, one id above SecCheckMy.
            [System.Runtime.InteropServices.DispIdAttribute(1610743855)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743856)]
        double SecCheckMz {
            // Base + 48, slot 55. This starts the Mz/MzVy pair, mirroring the My/MyVz pair just
            // above.
            [System.Runtime.InteropServices.DispIdAttribute(1610743856)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckMzVy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743857)]
        double SecCheckMzVy {
            // Base + 49, slot 56. This is the MzVy variant, one id above SecCheckMz.
            [System.Runtime.InteropServices.DispIdAttribute(1610743857)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckNMy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743858)]
        double SecCheckNMy {
            // Base + 50, slot 57. The combined N members start here and run NMy, NMz, MyMz, NMyMz.
            [System.Runtime.InteropServices.DispIdAttribute(1610743858)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckNMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743859)]
        double SecCheckNMz {
            // Base + 51, slot 58. It sits immediately after the NMy member.
            [System.Runtime.InteropServices.DispIdAttribute(1610743859)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckMyMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743860)]
        double SecCheckMyMz {
            // Base + 52, slot 59. Declaration order, not name, fixes the slot, so this member's
            // position between NMz and NMyMz is what binds it.
            [System.Runtime.InteropServices.DispIdAttribute(1610743860)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckNMyMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743861)]
        double SecCheckNMyMz {
            // Base + 53, slot 60. This is the last of the combined N and moment members.
            [System.Runtime.InteropServices.DispIdAttribute(1610743861)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// SecCheckMises
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743862)]
        double SecCheckMises {
            // Base + 54, slot 61. This closes the SecCheck run: 54 − 38 + 1 = 17 members.
            [System.Runtime.InteropServices.DispIdAttribute(1610743862)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// BuckCheckNb
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743863)]
        double BuckCheckNb {
            // Base + 55, slot 62. This is the first of the four BuckCheck members, at offsets 55
            // to 58.
            [System.Runtime.InteropServices.DispIdAttribute(1610743863)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// BuckCheckMy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743864)]
        double BuckCheckMy {
            // Base + 56, slot 63. It returns its own value from the COM object and does not depend
            // on BuckCheckNb having been read.
            [System.Runtime.InteropServices.DispIdAttribute(1610743864)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// BuckCheckNyMyMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743865)]
        double BuckCheckNyMyMz {
            // Base + 57, slot 64. It forms a Ny/Nz pair with the member one id higher.
            [System.Runtime.InteropServices.DispIdAttribute(1610743865)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// BuckCheckNzMyMz
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743866)]
        double BuckCheckNzMyMz {
            // Base + 58, slot 65. This closes the BuckCheck members.
            [System.Runtime.InteropServices.DispIdAttribute(1610743866)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// BuckCurveY
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743867)]
        double BuckCurveY {
            // Base + 59, slot 66. BuckCurveY and BuckCurveZ take the adjacent ids 1610743867 and
            // 1610743868.
            [System.Runtime.InteropServices.DispIdAttribute(1610743867)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// BuckCurveZ
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743868)]
        double BuckCurveZ {
            // Base + 60, slot 67. Like every member here, it is a double, so no enum or integer
            // conversion happens during marshaling.
            [System.Runtime.InteropServices.DispIdAttribute(1610743868)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsBuckStrenNbtrd
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743869)]
        double TorsBuckStrenNbtrd {
            // Base + 61, slot 68. It pairs with TorsBuckStrenNbtfrd, one id higher.
            [System.Runtime.InteropServices.DispIdAttribute(1610743869)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsBuckStrenNbtfrd
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743870)]
        double TorsBuckStrenNbtfrd {
            // Base + 62, slot 69. The two TorsBuckStren members differ in name by a single letter
            // and are told apart by id and slot.
            [System.Runtime.InteropServices.DispIdAttribute(1610743870)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// CritTorsStrenNx
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743871)]
        double CritTorsStrenNx {
            // Base + 63, slot 70. From here the members alternate between a Tors name and a
            // TorsFlex name, each Flex one id higher.
            [System.Runtime.InteropServices.DispIdAttribute(1610743871)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// CritTorsFlexStrenNxy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743872)]
        double CritTorsFlexStrenNxy {
            // Base + 64, slot 71. This is the Flex partner of CritTorsStrenNx.
            [System.Runtime.InteropServices.DispIdAttribute(1610743872)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsSlendLambx
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743873)]
        double TorsSlendLambx {
            // Base + 65, slot 72. Worked check: 1610743808 + 65 = 1610743873.
            [System.Runtime.InteropServices.DispIdAttribute(1610743873)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsFlexSlendLambxy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743874)]
        double TorsFlexSlendLambxy {
            // Base + 66, slot 73. This is the Flex partner of TorsSlendLambx.
            [System.Runtime.InteropServices.DispIdAttribute(1610743874)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsBuckParamFix
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743875)]
        double TorsBuckParamFix {
            // Base + 67, slot 74. It keeps the same Tors/TorsFlex alternation as the members
            // above.
            [System.Runtime.InteropServices.DispIdAttribute(1610743875)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsFlexBuckParamFixy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743876)]
        double TorsFlexBuckParamFixy {
            // Base + 68, slot 75. This is the Flex partner of TorsBuckParamFix.
            [System.Runtime.InteropServices.DispIdAttribute(1610743876)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsBuckCoeffXx
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743877)]
        double TorsBuckCoeffXx {
            // Base + 69, slot 76. Worked check: slot = 7 + 69 = 76.
            [System.Runtime.InteropServices.DispIdAttribute(1610743877)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsFlexBuckCoeffXxy
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743878)]
        double TorsFlexBuckCoeffXxy {
            // Base + 70, slot 77. This is the last Tors/TorsFlex pair.
            [System.Runtime.InteropServices.DispIdAttribute(1610743878)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// TorsLengthLt
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743879)]
        double TorsLengthLt {
            // Base + 71, slot 78. It stands alone, with no y/z or Flex partner.
            [System.Runtime.InteropServices.DispIdAttribute(1610743879)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// NonEffFlanPartBneffFl
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743880)]
        double NonEffFlanPartBneffFl {
            // Base + 72, slot 79. Its value is independent of the next member; reading one does
            // not read the other.
            [System.Runtime.InteropServices.DispIdAttribute(1610743880)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
        
        /// <summary>
        /// NonEffWebPartHneffWeb
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610743881)]
        double NonEffWebPartHneffWeb {
            // Last member: the highest id is 1610743881 = base + 73, at slot 80. A member appended
            // after it would take base + 74 and slot 81 without moving any existing one.
            [System.Runtime.InteropServices.DispIdAttribute(1610743881)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }
    }
}
