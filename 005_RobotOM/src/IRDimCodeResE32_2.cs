/*
 * Declares a read-only COM interface through which managed code reads a fixed set of double values
 * from a COM object. The runtime supplies no implementation. A caller gets the object from some
 * other COM call and casts it to this interface, and each property read is forwarded to the
 * object's matching getter. The interface holds no state of its own. Each value is fetched from
 * the underlying object at the moment it is read, so two reads may differ if that object changes
 * in between.
 */
namespace RobotOM
{
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	/// <summary>
	/// ComImport makes the runtime treat this as a description of an existing COM interface, and
	/// the Guid is the interface ID used when the runtime queries the object. If the Guid does not
	/// match what the object implements, the cast to this interface throws InvalidCastException.
	/// FDual with FDispatchable means the interface supports both early-bound vtable calls and
	/// late-bound IDispatch calls. That is why each member carries both a vtable position (its
	/// order here) and a DispId.
	/// </summary>
	[Guid("820E7536-2E4D-4ED6-B818-F03C9B24F991"), ComImport, TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IRDimCodeResE32_2
	{
		/// <summary>
		/// The DispIds start at 0x60020000 and rise by one per property in declaration order, so
		/// the low bits give the member's position. The accessor repeats the property's DispId.
		/// InternalCall marks the getter as having no managed body, so the call is routed to the
		/// COM object.
		/// </summary>
		[DispId(0x60020000)]
		double MaEffRatio { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020000)] get; }

		/// <summary>
		/// Every property here is get-only, so no value can be written back to the COM object
		/// through this interface.
		/// </summary>
		[DispId(0x60020001)]
		double PartEffRatio1 { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020001)] get; }

		/// <summary>
		/// The order of attributes inside the brackets does not matter. DispId before MethodImpl
		/// behaves the same as the reverse order on neighbouring members.
		/// </summary>
		[DispId(0x60020002)]
		double PartEffRatio2 { [DispId(0x60020002), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020003)]
		double PartEffRatio3 { [DispId(0x60020003), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020004)]
		double PartEffRatio4 { [DispId(0x60020004), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020005)]
		double PartEffRatio5 { [DispId(0x60020005), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// With ComImport, the declaration order of members fixes their vtable slots. Moving,
		/// inserting or removing a property here would shift every later slot, so early-bound calls
		/// would reach the wrong getter.
		/// </summary>
		[DispId(0x60020006)]
		double CompPartElastSectModulWyel { [DispId(0x60020006), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020007)]
		double CompPartElastSectModulWzel { [DispId(0x60020007), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020008)]
		double PartEffRatio6 { [DispId(0x60020008), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020009)]
		double PartEffRatio6Y { [DispId(0x60020009), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// Worked example: 0x6002000a minus 0x60020000 is 10, so this is the eleventh property,
		/// matching its position in the declaration.
		/// </summary>
		[DispId(0x6002000a)]
		double PartEffRatio6Z { [DispId(0x6002000a), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002000b)]
		double PartEffRatio7Y { [DispId(0x6002000b), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002000c)]
		double PartEffRatio7Z { [DispId(0x6002000c), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002000d)]
		double ShearMaxWebSlendBetaV { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002000d)] get; }

		[DispId(0x6002000e)]
		double ProfCodeAct { [DispId(0x6002000e), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// This value is declared as a double, like its neighbours, so callers receive a
		/// floating-point number and must do any conversion themselves.
		/// </summary>
		[DispId(0x6002000f)]
		double ProfGroup { [DispId(0x6002000f), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020010)]
		double ShearFlanSlendXs { [DispId(0x60020010), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020011)]
		double ShearWebSlendYs { [DispId(0x60020011), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020012)]
		double EffectSectModulWypleff { [DispId(0x60020012), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020013)]
		double EffectSectModulWzpleff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020013)] get; }

		[DispId(0x60020014)]
		double ShearCoeffEtaV { [DispId(0x60020014), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020015)]
		double TorsShearStressTauTorsY { [DispId(0x60020015), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020016)]
		double TorsShearStressTauTorsZ { [DispId(0x60020016), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020017)]
		double ShearExactStressTauY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020017)] get; }

		[DispId(0x60020018)]
		double ShearExactStressTauZ { [DispId(0x60020018), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020019)]
		double ShearExactWebAreaAw { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020019)] get; }

		[DispId(0x6002001a)]
		double ShearExactFlanArea { [DispId(0x6002001a), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002001b)]
		double ShearTorsStrenVtyrd { [DispId(0x6002001b), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002001c)]
		double ShearTorsStrenVtzrd { [DispId(0x6002001c), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// Despite the Is prefix, this getter is declared as a double rather than a bool. Any test
		/// on the value is left to the caller, and the code gives no mapping from number to
		/// meaning.
		/// </summary>
		[DispId(0x6002001d)]
		double IsPlastShearAnal { [DispId(0x6002001d), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002001e)]
		double ShearMaterialCapacityFs { [DispId(0x6002001e), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002001f)]
		double MaxStrsSig { [DispId(0x6002001f), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020020)]
		double MaxEffStrsSigEff { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020020)] get; }

		[DispId(0x60020021)]
		double EffComprStrsSigEffC { [DispId(0x60020021), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020022)]
		double EffBendStrsSigEffMyUpp { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020022)] get; }

		[DispId(0x60020023)]
		double EffBendStrsSigEffMzRght { [DispId(0x60020023), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020024)]
		double EffBendStrsSigEffMyLow { [DispId(0x60020024), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020025)]
		double EffBendStrsSigEffMzLeft { [DispId(0x60020025), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// The SecCheck properties continue the same numbering without gaps, from 0x60020026
		/// through 0x60020036. Their DispIds and vtable slots therefore line up one-to-one with
		/// their declaration order.
		/// </summary>
		[DispId(0x60020026)]
		double SecCheckVy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020026)] get; }

		[DispId(0x60020027)]
		double SecCheckVz { [DispId(0x60020027), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020028)]
		double SecCheckVyTors { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020028)] get; }

		[DispId(0x60020029)]
		double SecCheckVzTors { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020029)] get; }

		[DispId(0x6002002a)]
		double SecCheckExactVy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002a)] get; }

		[DispId(0x6002002b)]
		double SecCheckExactVz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002002b)] get; }

		[DispId(0x6002002c)]
		double SecCheckNt { [DispId(0x6002002c), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002002d)]
		double SecCheckNc { [DispId(0x6002002d), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002002e)]
		double SecCheckMy { [DispId(0x6002002e), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002002f)]
		double SecCheckMyVz { [DispId(0x6002002f), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020030)]
		double SecCheckMz { [DispId(0x60020030), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020031)]
		double SecCheckMzVy { [DispId(0x60020031), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020032)]
		double SecCheckNMy { [DispId(0x60020032), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020033)]
		double SecCheckNMz { [DispId(0x60020033), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020034)]
		double SecCheckMyMz { [DispId(0x60020034), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020035)]
		double SecCheckNMyMz { [DispId(0x60020035), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020036)]
		double SecCheckMises { [DispId(0x60020036), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// The BuckCheck properties start at 0x60020037, directly after the last SecCheck entry.
		/// Inserting a member between the two groups would renumber nothing here but would still
		/// shift the vtable slots after it.
		/// </summary>
		[DispId(0x60020037)]
		double BuckCheckNb { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020037)] get; }

		[DispId(0x60020038)]
		double BuckCheckMy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020038)] get; }

		[DispId(0x60020039)]
		double BuckCheckNyMyMz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020039)] get; }

		[DispId(0x6002003a)]
		double BuckCheckNzMyMz { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003a)] get; }

		/// <summary>
		/// This value also comes back as a double, and the interface gives no further detail on its
		/// encoding.
		/// </summary>
		[DispId(0x6002003b)]
		double BuckCurveY { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6002003b)] get; }

		[DispId(0x6002003c)]
		double BuckCurveZ { [DispId(0x6002003c), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002003d)]
		double TorsBuckStrenNbtrd { [DispId(0x6002003d), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002003e)]
		double TorsBuckStrenNbtfrd { [DispId(0x6002003e), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x6002003f)]
		double CritTorsStrenNx { [DispId(0x6002003f), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020040)]
		double CritTorsFlexStrenNxy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020040)] get; }

		[DispId(0x60020041)]
		double TorsSlendLambx { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020041)] get; }

		[DispId(0x60020042)]
		double TorsFlexSlendLambxy { [DispId(0x60020042), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020043)]
		double TorsBuckParamFix { [DispId(0x60020043), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020044)]
		double TorsFlexBuckParamFixy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60020044)] get; }

		[DispId(0x60020045)]
		double TorsBuckCoeffXx { [DispId(0x60020045), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020046)]
		double TorsFlexBuckCoeffXxy { [DispId(0x60020046), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// Each getter, this one included, makes a separate cross-boundary COM call. Code that
		/// reads the same value repeatedly pays that cost each time unless it keeps the result in a
		/// local.
		/// </summary>
		[DispId(0x60020047)]
		double TorsLengthLt { [DispId(0x60020047), MethodImpl(MethodImplOptions.InternalCall)] get; }

		[DispId(0x60020048)]
		double NonEffFlanPartBneffFl { [DispId(0x60020048), MethodImpl(MethodImplOptions.InternalCall)] get; }

		/// <summary>
		/// This is the last member. 0x60020049 minus 0x60020000 is 73, so the interface declares 74
		/// properties in total. A member added after this one would take the next vtable slot and
		/// DispId 0x6002004a, and would only work if the COM object exposes a matching entry.
		/// </summary>
		[DispId(0x60020049)]
		double NonEffWebPartHneffWeb { [DispId(0x60020049), MethodImpl(MethodImplOptions.InternalCall)] get; }
	}
}
