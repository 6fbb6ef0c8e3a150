/*
 * Lists the bridge's roadways, giving each item its own BMassRoadwayControl bound to that roadway.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;

  using REX.Bridges.Common.Collections;
  using REX.Bridges.Common.Bridge;
  using REX.Bridges.Common.Bridge.Interfaces;

  public class BMassRoadwaysControl : BElementsControl<BMassRoadway, Control>
  {
    public BMassRoadwaysControl(BExtension extension) :
      base(extension)
    {
    }

    protected override IBElementControl<BMassRoadway> NewElementControl(BMassRoadway element)
    {
      BMassRoadwayControl result = new BMassRoadwayControl();

      result.Element = element;

      return result;
    }

    #region PROPERTIES.PUBLIC
    public override BBindingList<BMassRoadway> Elements
    {
      get
      {
        // The cast requires a bridge implementing IBridgeWithRoadways; any other bridge makes this
        // getter throw InvalidCastException.
        return ((IBridgeWithRoadways) this.Bridge).Roadways;
      }
    }
    #endregion
  }
}
