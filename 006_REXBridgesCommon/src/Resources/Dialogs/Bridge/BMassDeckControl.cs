/*
 * Element control for mass decks, adding nothing to BElementControl.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;

  using REX.Bridges.Common.Bridge;

  public class BMassDeckControl : BElementControl<BMassDeck>
  {
    public BMassDeckControl()
    {
    }
  }
}
