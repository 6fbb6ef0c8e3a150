/*
 * Data object for bars, bound to its parent REX extension with no state of its own.
 */
using System.Windows.Forms;
using System.Xml.Serialization;

using Autodesk.REX.Controls;

namespace REX.DSteelConnColumnB.Main
{
   #region Data Control
   public class DataBar : REX.Common.REXExtensionObject
   {
      public DataBar(REX.Common.REXExtension Ext) : base(Ext)
      {
      }
   }
   #endregion
}
