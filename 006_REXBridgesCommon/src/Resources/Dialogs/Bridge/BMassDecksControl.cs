/*
 * Lists the bridge's decks, giving each item its own BMassDeckControl bound to that deck.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;

  using REX.Bridges.Common.Collections;
  using REX.Bridges.Common.Bridge;
  using REX.Bridges.Common.Bridge.Interfaces;

  public class BMassDecksControl : BElementsControl<BMassDeck, Control>
  {
    public BMassDecksControl(BExtension extension) :
      base(extension)
    {
    }

    protected override IBElementControl<BMassDeck> NewElementControl(BMassDeck element)
    {
      BMassDeckControl result = new BMassDeckControl();

      result.Element = element;

      return result;
    }

    #region PROPERTIES.PUBLIC
    public override BBindingList<BMassDeck> Elements
    {
      get
      {
        // The cast requires a bridge implementing IBridgeWithDecks; any other bridge makes this
        // getter throw InvalidCastException.
        return ((IBridgeWithDecks) this.Bridge).Decks;
      }
    }
    #endregion
  }
}
