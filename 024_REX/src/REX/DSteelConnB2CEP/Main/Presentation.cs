/*
 * Extension object whose body is only the base constructor call.
 */
using Autodesk.Revit.DB;
using REX.Common;

namespace REX.DSteelConnB2CEP.Main
{
  public class Presentation : REXExtensionObject
  {
    public Presentation(REX.Common.REXExtension Ext) : base(Ext)
    {
    }
  }
}
