/*
 * Lists the bridge's girder type views, giving each item its own BGirdersTypeElementControl bound
 * to that view.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;
  using REX.Bridges.Common.Collections;
  using REX.Bridges.Common.Bridge;
  using REX.Bridges.Common.Bridge.Interfaces;

  public class BGirderTypeViewsControl : BElementsControl<BGirdersTypeView, Control>
  {
    public BGirderTypeViewsControl(BExtension extension) : 
      base(extension)
    {
    }

    protected override IBElementControl<BGirdersTypeView> NewElementControl(BGirdersTypeView element)
    {
      BGirdersTypeElementControl result = new BGirdersTypeElementControl();

      result.Element = element;

      return result;
    }

    #region PROPERTIES.PUBLIC
    public override BBindingList<BGirdersTypeView> Elements
    {
      get
      {
        // The cast requires a bridge implementing IBridgeWithGirders; any other bridge makes this
        // getter throw InvalidCastException.
        return ((IBridgeWithGirders) this.Bridge).GirderTypeViews;
      }
    }
    #endregion
  }
}
