/*
 * Presentation object that only binds to its parent REX extension and adds no behaviour.
 */
namespace REX.DSteelConnColumnB.Main
{
   /// <summary>
   /// Class Presentation
   /// </summary>
   public class Presentation : REX.Common.REXExtensionObject
   {
      #region Constructors/Destructor
      public Presentation(REX.Common.REXExtension Ext) : base(Ext)
      {
      }

      #endregion
   }
}
