/*
 * Lists the bridge's barriers, giving each item its own BMassBarrierControl bound to that barrier.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;

  using REX.Bridges.Common.Collections;
  using REX.Bridges.Common.Bridge;
  using REX.Bridges.Common.Bridge.Interfaces;

  public class BMassBarriersControl : BElementsControl<BMassBarrier, Control>
  {
    public BMassBarriersControl(BExtension extension) :
      base(extension)
    {
    }

    protected override IBElementControl<BMassBarrier> NewElementControl(BMassBarrier element)
    {
      BMassBarrierControl result = new BMassBarrierControl();

      result.Element = element;

      return result;
    }

    #region PROPERTIES.PUBLIC
    public override BBindingList<BMassBarrier> Elements
    {
      get
      {
        // The cast requires a bridge implementing IBridgeWithBarriers; any other bridge makes this
        // getter throw InvalidCastException.
        return ((IBridgeWithBarriers) this.Bridge).Barriers;
      }
    }
    #endregion
  }
}
