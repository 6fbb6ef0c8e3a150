/*
 * Item control for a girder group view, captioned with its Support's name rather than its own,
 * with the link labels hidden.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System;
  using System.Windows.Forms;

  using REX.Bridges.Common.Bridge;

  public class BGirderGroupViewControl : BElementControl<BGirderGroupView>
  {
    public BGirderGroupViewControl()
    {
    }

    protected override void OnElementChanged()
    {
      base.OnElementChanged();

      this.Text = this.Element.Support.Name;
      this.LinkLabelsControlCore.Visible = false;
    }

    protected override void OnElementNameChanged(object sender, EventArgs e)
    {
      this.Text = this.Element.Support.Name;
    }
  }
}
