/*
 * Prepares unit access for the extension: Setup creates App.RexUnits.UnitsAccessControl only when
 * the host RCAD object is a COM object and passes its result on; Update just runs Setup again.
 */
using System.Windows.Forms;

using REX.Common;







namespace AccessUnitsExtensions

{
  /// <summary>

  /// Zugriff auf Addin-Dialog Einheiten einstellen

  /// </summary>

  class AccessUnitsExtension : REXExtensionObject, IREXExtensionAccessUnitsControl

  {

    IREXExtensionAccessUnitsControl accessUnitsControl;



    public AccessUnitsExtension(REXExtension Ext)

      : base(Ext)

    { }



    public bool Setup()

    {

      bool lb_success = true;

      if (ThisExtension.RCAD.IsCOMObject)

      {

        accessUnitsControl = new App.RexUnits.UnitsAccessControl(this);

      }



      if (accessUnitsControl != null)

      {

        return accessUnitsControl.Setup();

      }



      // With no COM host there is no control, so success is reported.
      return lb_success;

    }



    public void Update()

    {

      Setup();

    }

  }

}
