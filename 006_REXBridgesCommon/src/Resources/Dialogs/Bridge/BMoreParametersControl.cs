/*
 * Parameter list filled from the element's GetMoreParameters and refreshed whenever the element's
 * Revit side raises MoreParametersChanged. The Element setter unhooks the old Revit side before
 * the base switches elements, and OnElementChanged then hooks the new one.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System;
  using System.Collections.Generic;

  using System.Windows.Forms;

  using System.ComponentModel;

  using REX.Bridges.Common.Bridge;

  public class BMoreParametersControl : BParametersControl
  {
    public BMoreParametersControl()
    {
    }

    protected override IEnumerable<IBParameter> GetParameters()
    {
      // The parameters are yielded lazily, so GetMoreParameters runs only when the caller
      // enumerates the result.
      foreach (IBParameter parameter in this.Element.GetMoreParameters())
      {
        yield return parameter;
      }
    }

    /// <summary>
    /// The previous element's Revit side loses the handler before the element changes.
    /// </summary>
    public override BElement Element
    {
      get { return base.Element; }
      set
      {
        if (base.Element != null && base.Element != value)
        {
          base.Element.Revit.MoreParametersChanged -= OnElementRevitMoreParametersChanged;
        }
        base.Element = value;
      }
    }

    protected override void OnElementChanged()
    {
      base.OnElementChanged();

      if (this.Element != null)
      {
        // Revit is used without a null check, so a non-null element here must have a Revit side.
        this.Element.Revit.MoreParametersChanged += OnElementRevitMoreParametersChanged;
      }
   }

    protected virtual void OnElementRevitMoreParametersChanged(object sender, EventArgs e)
    {
      this.RefreshParameters();
    }

    /// <summary>
    /// Left empty so the base reaction to category changes does not run; this list is rebuilt only
    /// on MoreParametersChanged.
    /// </summary>
    protected override void OnElementCategoriesChanged(object sender, ListChangedEventArgs e)
    {
    }
  }
}
