// The program's own missing code: the display format manager of an extension (REX.Common.REXDFM,
// REXExtension.DFM). It keeps the unit-aware controls of the pages: a value is kept in the program's
// base unit and shown in the display unit of its category (REXDFM.DisplayDefinition). The work is done
// by 010's UnitObjectManager, the same manager under its other name; this adds the change delegates
// that it and the callers (REXDFM.EventHandlerChange) name.
using Autodesk.REX.Controls.Common;

namespace REX.Common
{
	public class REXDFM : UnitObjectManager
	{
		public REXDFM(REXExtension extension)
			: base(extension)
		{
		}

		/// <summary>Registers a control in a unit category, power 1 (a length, not an area).</summary>
		public bool AddUnitObject(IUnitObject unitObject, REXUnits.EnumUnits unitType)
		{
			return AddUnitObject(unitObject, unitType, 1);
		}
	}

	public partial class UnitObjectManager
	{
		/// <summary>A registered control's text changed (ControlUnitObjectOk / ControlUnitObjectError).</summary>
		public delegate void EventHandlerChange(IUnitObject unitObject);

		/// <summary>A registered control lost the focus (ControlUnitObjectLostFocus).</summary>
		public delegate void EventHandlerLost(IUnitObject unitObject);
	}
}
