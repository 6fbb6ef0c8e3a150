/*
 * Wraps a single SteelConnectionExtension, which is built with this application as its owner.
 * GetExtension returns that instance, and text lookups are forwarded to it. Version strings are
 * fixed for each REXVersionType.
 */
using ExtensionAccessor;
using REX.Common;

namespace REX.DSteelConnB2CEP
{
  public class FoundationApplication : REXApplication
  {
    private SteelConnectionExtension mExtension;

    public FoundationApplication()
    {
      mExtension = new SteelConnectionExtension(this);
    }
    
    public override REXExtension GetExtension()
    {
      return mExtension;
    }

    public override string GetText(string Name)
    {
      return GetExtension().OnGetText(Name);
    }

    public override string GetVersion(Autodesk.REX.Common.REXVersionType Version)
    {
      switch (Version)
      {
        case Autodesk.REX.Common.REXVersionType.SteelConnection:
        case Autodesk.REX.Common.REXVersionType.TopConnection:
        case Autodesk.REX.Common.REXVersionType.FeatheringConnection:
          return "1.0";
        case Autodesk.REX.Common.REXVersionType.EngineConnection:
          return "1.1";
        case Autodesk.REX.Common.REXVersionType.LibraryConnection:
          return "1.5";
        // Version types not listed above get an empty string.
        default:
          return "";
      }
    }
  }
}
