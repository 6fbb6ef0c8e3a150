/*
 * XML-serialisable description of a family parameter, holding its bridge name, group, Revit name,
 * symbol, text, unit type as a string, and visibility and mass flags. Initialize links it to its
 * owning BFamilyRevitXml, which also serves as its extension parent. Extension is found through
 * that parent chain on first use and cached. The application, context and extension accessors all
 * route through Extension.
 */
using System.ComponentModel;
using System.Xml.Serialization;

using REX.Bridges.Common.Extension;
using REX.Common;

namespace REX.Bridges.Common.Bridge.Revit
{
   public class BParameterRevitXml : IBExtensionChildObject, IBExtensionObject
   {
      private BFamilyRevitXml _elementXml;
      private BExtension _ext;
      private string _bridgeName;
      private string _groupName;
      private string _name;
      private string _symbol;
      private string _text;
      private string _unitType;
      /// <summary>
      /// This starts as true to match DefaultValue(true). XmlSerializer does not write a default
      /// value and leaves an absent attribute at the field's initial value, so the two must agree.
      /// </summary>
      private bool _mass;
      private bool _visible = true;

      public BParameterRevitXml()
      {
      }

      /// <summary>
      /// Copies only the serialised fields. The clone has no owning family and no cached extension
      /// until Initialize is called on it.
      /// </summary>
      public virtual BParameterRevitXml Clone()
      {
         BParameterRevitXml answer = new BParameterRevitXml()
                                        {
                                           _bridgeName = _bridgeName,
                                           _groupName = _groupName,
                                           _mass = _mass,
                                           _name = _name,
                                           _text = _text,
                                           _symbol = _symbol,
                                           _unitType = _unitType,
                                           _visible = _visible
                                        };
         return answer;
      }

      /// <summary>
      /// This must run before FamilyXml, Extension or the This* accessors are used, since they all
      /// depend on the owner set here.
      /// </summary>
      public virtual void Initialize(BFamilyRevitXml elementXml)
      {
         _elementXml = elementXml;
      }

      public override string ToString()
      {
         // With BridgeName "B", Name "N" and Symbol "s" this gives "B / N - s". An empty symbol
         // appends null, which adds nothing.
         string ret = !string.IsNullOrEmpty(BridgeName) ? BridgeName + " / " : string.Empty;
         ret += Name;
         ret += !string.IsNullOrEmpty(Symbol) ? " - " + Symbol : null;
         return ret;
      }

      #region Implementation of IBExtensionChildObject

      [Browsable(false)]
      public virtual BFamilyRevitXml FamilyXml
      {
         get { return _elementXml; }
      }

      [Browsable(false)]
      public virtual BExtension Extension
      {
         get
         {
            // The lookup is cached only once it returns non-null, so a null result is retried on
            // the next access.
            if (_ext == null)
               _ext = BExtensionChildObject.FindExtension(this);
            return _ext;
         }
      }

      IBExtensionObject IBExtensionChildObject.ExtensionParentObject
      {
         get { return _elementXml; }
      }

      #endregion

      [Browsable(false)]
      public REXApplication ThisApplication
      {
         get { return Extension.ThisApplication; }
      }

      [Browsable(false)]
      public Autodesk.REX.Common.REXContext ThisContext
      {
         get { return Extension.ThisContext; }
      }

      [Browsable(false)]
      public REXExtension ThisExtension
      {
         get { return Extension; }
      }

      /// <summary>
      /// Serialised under the attribute name "BrinoZaName", not the property name. Renaming either
      /// side breaks existing files.
      /// </summary>
      [XmlAttribute(AttributeName = "BrinoZaName")]
      [DefaultValue(null)]
      public virtual string BridgeName
      {
         get { return _bridgeName; }
         set { _bridgeName = value; }
      }

      [XmlAttribute]
      [DefaultValue(null)]
      public virtual string GroupName
      {
         get { return _groupName; }
         set { _groupName = value; }
      }

      /// <summary>
      /// With DefaultValue(""), an empty string is not written, so it reads back as the field's
      /// initial null.
      /// </summary>
      [XmlAttribute]
      [DefaultValue("")]
      public virtual string Name
      {
         get { return _name; }
         set { _name = value; }
      }

      [XmlAttribute]
      [DefaultValue("")]
      public virtual string Symbol
      {
         get { return _symbol; }
         set { _symbol = value; }
      }

      [XmlAttribute]
      [DefaultValue("")]
      public virtual string Text
      {
         get { return _text; }
         set { _text = value; }
      }

      [XmlAttribute]
      [DefaultValue(null)]
      public virtual string UnitType
      {
         get { return _unitType; }
         set { _unitType = value; }
      }

      [XmlAttribute]
      [DefaultValue(true)]
      public virtual bool Visible
      {
         get { return _visible; }
         set { _visible = value; }
      }

      [XmlAttribute]
      [DefaultValue(false)]
      public virtual bool Mass
      {
         get { return _mass; }
         set { _mass = value; }
      }
   }
}
