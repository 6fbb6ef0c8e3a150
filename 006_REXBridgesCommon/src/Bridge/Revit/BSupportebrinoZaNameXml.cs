/*
 * XML-serialisable holder for one bridge class name, written as the BridgeClassName attribute and
 * left out when null.
 */
using System.ComponentModel;
using System.Xml.Serialization;

namespace REX.Bridges.Common.Bridge.Revit
{
   #region Implementation

   public class BSupportebrinoZaNameXml
   {
      private string _bridgeClassName;

      #region Implementation

      [XmlAttribute(AttributeName = "BridgeClassName")]
      [DefaultValue(null)]
      public virtual string BridgeClassName
      {
         get { return _bridgeClassName; }
         set { _bridgeClassName = value; }
      }

      #endregion
   }
   #endregion
}
