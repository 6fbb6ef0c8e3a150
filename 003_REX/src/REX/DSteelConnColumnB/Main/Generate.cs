using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using REX.Common;

namespace REX.DSteelConnColumnB.Main
{
   /// <summary>
   /// Class Generate
   /// </summary>
   public class Generate : REX.Common.REXExtensionObject
   {
      #region Constructors/Destructor

      /// <summary>
      /// Creates a new instance of this class.
      /// </summary>
      /// <param name="Ext">parent Extension.</param>
      public Generate(REX.Common.REXExtension Ext) : base(Ext)
      {
      }

      #endregion
   }
}
