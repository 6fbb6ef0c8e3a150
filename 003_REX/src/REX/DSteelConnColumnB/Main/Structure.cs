/*
 * Structure object that only binds to its parent REX extension and adds no behaviour.
 */
namespace REX.DSteelConnColumnB.Main
{
   /// <summary>
   /// Class Structure
   /// </summary>
   public class Structure : REX.Common.REXExtensionObject
   {
      #region Constructors/Destructor

      public Structure(REX.Common.REXExtension Ext) : base(Ext)
      {
      }

      #endregion
   }
}
