/*
 * Element control for mass roadways, adding nothing to BElementControl.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System.Windows.Forms;

  using REX.Bridges.Common.Extension;

  using REX.Bridges.Common.Bridge;

  public class BMassRoadwayControl : BElementControl<BMassRoadway>
  {
    public BMassRoadwayControl()
    {
    }
  }
}
