/*
 * Handles the barCount kind; its Dump only calls GetElements and adds no XML of its own.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using ElementDumping;

namespace BarCountDumpers
{
  class BarCountDumper : ElementDumper
  {
    internal override void Dump()
    {
      GetElements();
    }
  }
}
