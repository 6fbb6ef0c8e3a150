/*
 * Lists the bridge's girder group views, giving each item its own BGirderGroupViewControl bound to
 * that view.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;
  using REX.Bridges.Common.Collections;
  using REX.Bridges.Common.Bridge;
  using REX.Bridges.Common.Bridge.Interfaces;

  public class BGirderGroupViewsControl : BElementsControl<BGirderGroupView, Control>
  {
    public BGirderGroupViewsControl(BExtension extension) : 
      base(extension)
    {
    }

    protected override IBElementControl<BGirderGroupView> NewElementControl(BGirderGroupView element)
    {
      BGirderGroupViewControl result = new BGirderGroupViewControl();

      result.Element = element;

      return result;
    }

    #region PROPERTIES.PUBLIC
    public override BBindingList<BGirderGroupView> Elements
    {
      get
      {
        // The cast requires a bridge implementing IBridgeWithGirders; any other bridge makes this
        // getter throw InvalidCastException.
        return ((IBridgeWithGirders) this.Bridge).GirderGroupViews;
      }
    }
    #endregion
  }
}
