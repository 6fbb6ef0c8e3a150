using System;
using System.Windows.Forms;
using REX.Common;
using ADWS = Autodesk.REX.Common;
using REX.DInventor2Robot.Resources.Dialogs;

namespace REX.DInventor2Robot
{
  public class FoundationApplication : REX.Common.REXApplication
  {
    #region Variables

    Extension.RobotExtension mExtension;

    #endregion

    #region Constructor

    public FoundationApplication()
      : base()
    {
      // The extension is built with the application, so GetExtension and GetText always have one
      // to use.
      mExtension = new Extension.RobotExtension(this);
    }

    #endregion

    #region Methods

    public override bool OnCreate()
    {
      return true;
    }

    public override REX.Common.REXExtension GetExtension()
    {
      return mExtension;
    }

    /// <summary>
    /// The base module (whose version the engine's start check parses), engine, file and model
    /// versions all report 1.0; V1_10 and Active report 2.3; any other kind gives an empty string.
    /// </summary>
    public override string GetVersion(ADWS.REXVersionType Version)
    {
      switch (Version)
      {
        case ADWS.REXVersionType.VER_BASEMODULE_INTERNAL:
        case ADWS.REXVersionType.Engine:
        case ADWS.REXVersionType.File:
        case ADWS.REXVersionType.Model:
          return "1.0";
        case ADWS.REXVersionType.V1_10:
            return "2.3";
		case ADWS.REXVersionType.Active:
            return "2.3";
        default:
          return "";
      }
    }

    public override string GetText(string Name)
    {
      return mExtension.OnGetText(Name);
    }
    #endregion
  }
}
