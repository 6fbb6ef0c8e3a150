/*
 * Shows an element's family name and family type name as two drop-down lists and keeps them in
 * step with the element in both directions. Assigning Element hooks its PropertyChanged event, so
 * changes in the model rebind or reselect the lists, while picks in the lists are written back to
 * FamilyName or FamilyTypeName. The _SettingValue flag marks rebinding done by code, so the
 * SelectedIndexChanged events it raises are not taken as picks. The family list is rebound before
 * the type list, because a family change can bring a new type list.
 */
namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
  using System;

  using System.ComponentModel;
  using System.Collections.ObjectModel;

  using System.Windows.Forms;

  using Autodesk.REX.Common;

  using REX.Bridges.Common;
  using REX.Bridges.Common.Extension;
  using REX.Bridges.Common.Bridge;

  public partial class BFamilyTypeControl : BExtensionControl
  {
    public BFamilyTypeControl(BExtension extension) :
      base(extension)
    {
      // Label texts are set only after InitializeComponent has created the labels.
      this.InitializeComponent();
      this.InitializeComponentText();
    }

    /// <summary>
    /// Parameterless form, used when the control is built without an extension, as
    /// BMoreParametersForm does.
    /// </summary>
    public BFamilyTypeControl()
    {
      this.InitializeComponent();
      this.InitializeComponentText();
    }

    #region MISC
    /// <summary>
    /// True while code rebinds a list; both SelectedIndexChanged handlers skip their write-back
    /// while it is set.
    /// </summary>
    private bool _SettingValue;

    private BElement _Element;

    protected virtual void OnElementChanged()
    {
      if (this.Element != null)
      {
        // The handler is hooked and the lists are filled only when the host is Revit and the
        // element has a Revit side; otherwise the control is hidden. A null element leaves the
        // lists and visibility unchanged.
        if ((this.Extension.Context.Product.Type == REXInterfaceType.Revit) && (this.Element.Revit != null))
        {
          this.Element.PropertyChanged += OnElementPropertyChanged;

          this.OnElementFamilyNameChanged();
          this.OnElementFamilyTypeNameChanged();

          this.Visible = true;

          return;
        }

        this.Visible = false;
      }
    }

    private void OnElementPropertyChanged(object sender, PropertyChangedEventArgs e)
    {
      string propertyName = e.PropertyName;

      if (propertyName == "FamilyName")
      {
        this.OnElementFamilyNameChanged();

        return;
      }

      if (propertyName == "FamilyTypeName")
      {
        this.OnElementFamilyTypeNameChanged();

        return;
      }
    }

    protected virtual void OnElementCategoriesChanged()
    {
      this._SettingValue = true;

      // The check is by reference, so the combo is rebound only when a different collection
      // instance comes back; the same instance keeps its binding and selection.
      ReadOnlyCollection<string> familyNames = this.Element.Revit.FamilyNames;
      if (this.FamilyNameComboBoxCore.DataSource != familyNames)
      {
        // Avoid a crash: "You cannot call ResetUserInterface during this event."
        this.FamilyNameComboBoxCore.DataSource = null;
        // Add again a data source
        this.FamilyNameComboBoxCore.DataSource = familyNames;
      }

      this._SettingValue = false;
    }

    protected virtual void OnElementFamilyNameChanged()
    {
      this.OnElementCategoriesChanged();

      // A null data source means no family list is bound, so nothing is selected and the type list
      // is left alone.
      if (this.FamilyNameComboBoxCore.DataSource != null)
      {
        int index = this.Element.Revit.FamilyNameIndex;

        // This raises SelectedIndexChanged with _SettingValue false, but OnFamilyNameChanged
        // writes only if the shown text differs from Element.FamilyName.
        this.FamilyNameComboBoxCore.SelectedIndex = index;

        ReadOnlyCollection<string> familyTypeNames = this.Element.Revit.FamilyTypeNames;
        if (this.FamilyTypeNameComboBoxCore.DataSource != familyTypeNames)
        {
          this._SettingValue = true;
          this.FamilyTypeNameComboBoxCore.DataSource = familyTypeNames;
          this._SettingValue = false;
          // A type that the new family lacks gives way to the first listed one.
          if (familyTypeNames.Count > 0 && familyTypeNames.IndexOf(this.Element.Revit.FamilyTypeName) < 0)
          {
            this.OnFamilyTypeNameChanged();
          }
          // One type or none leaves the type list disabled; two or more enable it.
          this.FamilyTypeNameComboBoxCore.Enabled = (familyTypeNames.Count > 1);
        }
      }
    }

    protected virtual void OnElementFamilyTypeNameChanged()
    {
      if (this.FamilyTypeNameComboBoxCore.DataSource != null)
      {
        int index = this.Element.Revit.FamilyTypeNameIndex;

        this.FamilyTypeNameComboBoxCore.SelectedIndex = index;
      }
    }

    protected virtual void OnFamilyNameComboBoxSelectedIndexChanged(object sender, EventArgs e)
    {
      // Check if we are not setting the value programmatically
      if (this._SettingValue == false)
      {
        this.OnFamilyNameChanged();
      }
    }

    /// <summary>
    /// Ignores the index changes raised while a new type list is being bound.
    /// </summary>
    protected virtual void OnFamilyTypeNameComboBoxSelectedIndexChanged(object sender, EventArgs e)
    {
      // Check if we are not setting the value programmatically
      if (this._SettingValue == false)
      {
        this.OnFamilyTypeNameChanged();
      }
    }

    protected virtual void OnFamilyNameChanged()
    {
      // The comparison stops a programmatic selection, whose text already matches the element,
      // from writing the same value back.
      if (this.FamilyNameComboBoxCore.Text != this.Element.FamilyName)
      {
        // Avoid a crash: "Safearray: Type mismatch."
        this.Element.FamilyName = this.FamilyNameComboBoxCore.Text;
      }
    }

    protected virtual void OnFamilyTypeNameChanged()
    {
      if (this.FamilyTypeNameComboBoxCore.Text != this.Element.FamilyTypeName)
      {
        this.Element.FamilyTypeName = this.FamilyTypeNameComboBoxCore.Text;
      }
    }
    #endregion

    #region PROPERTIES
    public virtual BElement Element
    {
      get
      {
        return this._Element;
      }
      set
      {
        // Assigning the same element again does nothing, so its handler is never hooked twice.
        if (this.Element != value)
        {
          if (this._Element != null)
          {
            // The old element is unhooked first so its later changes no longer drive these lists.
            this._Element.PropertyChanged -= OnElementPropertyChanged;
          }

          this._Element = value;

          this.OnElementChanged();
        }
      }
    }
    #endregion

    #region PROPERTIES.PROTECTED
    protected virtual ComboBox FamilyNameComboBoxCore
    {
      get
      {
        return this._FamilyNameComboBoxCore;
      }
    }

    protected virtual ComboBox FamilyTypeNameComboBoxCore
    {
      get
      {
        return this._FamilyTypeNameComboBoxCore;
      }
    }
    #endregion
  }
}
