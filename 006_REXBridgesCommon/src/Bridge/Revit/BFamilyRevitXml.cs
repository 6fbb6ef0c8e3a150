using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Revit
{
    /// <summary>
    /// Xml file - serialized with XmlSerializer.
    /// </summary>
    /// <since>2011.4.1.0000</since>
    [XmlRoot(ElementName = "XmlBrinoZaFamily")]
    public class BFamilyRevitXml : IBExtensionObject
    {

        #region Constructors

        #endregion

        #region Methods

        /// <summary>
        /// Creates a new object that is a copy of the current instance.
        /// </summary>
        /// <returns>
        /// A new object that is a copy of this instance.
        /// </returns>
        public virtual BFamilyRevitXml Clone()
        {
            BFamilyRevitXml result = new BFamilyRevitXml();
            // The category string is shared, which is fine because strings are immutable.
            result.Categories = Categories;

            foreach (BParameterRevitXml parameter in Parameters)
            {
                // Parameters are deep-copied, but supported bridge names are shared references.
                result.Parameters.Add(parameter.Clone());
            }
            foreach (BSupportebrinoZaNameXml supportebrinoZa in SupportebrinoZas)
            {
                result.SupportebrinoZas.Add(supportebrinoZa);
            }
            // The copy gets no extension; Initialize must be called again before Extension-based
            // members are used.
            return result;
        }

        /// <summary>Initializes the specified extension.</summary>
        /// <param name="extension">The extension.</param>
        /// <since>2011.2</since>
        public virtual void Initialize(BExtension extension)
        {
            _Extension = extension;
        }

        /// <summary>Gets the element categories.</summary>
        public virtual BReadOnlyCollection<BElementCategory> GetElementCategories()
        {
            // Requires Initialize to have run, because Extension is null until then.
            BReadOnlyCollection<BElementCategory> result = BElementCategory.GetElementCategories(Categories, Extension.Bridge);
            return result;
        }

        #endregion
        #region Properties

        /// <summary>Gets the extension.</summary>
        /// <value>The property value.</value>
        /// <since>2011.2</since>
        public virtual BExtension Extension
        {
            get { return _Extension; }
        }

        #region IBExtensionObject Members

        /// <inheritdoc />
        [System.ComponentModel.Browsable(false)]
        public REX.Common.REXApplication ThisApplication
        {
            // Throws when the object has not been initialized with an extension.
            get { return Extension.ThisApplication; }
        }
        /// <inheritdoc />
        [System.ComponentModel.Browsable(false)]
        public Autodesk.REX.Common.REXContext ThisContext
        {
            get { return Extension.ThisContext; }
        }
        /// <inheritdoc />
        [System.ComponentModel.Browsable(false)]
        public REX.Common.REXExtension ThisExtension
        {
            get { return Extension; }
        }

        #endregion

        /// <summary>Gets or sets the categories.</summary>
        /// <value>The categories.</value>
        /// <since>2011.6.2</since>
        [XmlElement(ElementName = "BrinoZaCategoriesHash")]
        public virtual String Categories
        {
            get { return _Categories; }
            set { _Categories = value; }
        }

        /// <summary>Gets the parameters.</summary>
        /// <value>The property value.</value>
        /// <since>2011.4</since>
        [XmlArray(IsNullable = true)]
        [XmlArrayItem(ElementName = "XmlBrinoZaFamilyParameter")]
        public virtual List<BParameterRevitXml> Parameters
        {
            get
            {
                // The list is created lazily so XmlSerializer can add items to a getter-only list.
                if (_Parameters == null)
                {
                    _Parameters = new List<BParameterRevitXml>();
                }
                return _Parameters;
            }
        }

        /// <summary>Gets the supported bridge names.</summary>
        /// <value>
        /// The property value.
        /// </value>
        [XmlArray(ElementName = "XmlSupportebrinoZas", IsNullable = true)]
        [XmlArrayItem(ElementName = "XmlSupportebrinoZaName")]
        public virtual List<BSupportebrinoZaNameXml> SupportebrinoZas
        {
            get
            {
                // Created lazily for the same reason as Parameters.
                if (_SupportebrinoZaNames == null)
                {
                    _SupportebrinoZaNames = new List<BSupportebrinoZaNameXml>();
                }
                return _SupportebrinoZaNames;
            }
        }

        #endregion

        #region Fields

        /// <summary>Categories backing field.</summary>
        private String _Categories;
        /// <summary>Extension backing field.</summary>
        private BExtension _Extension;
        /// <summary>Parameters backing field.</summary>
        private List<BParameterRevitXml> _Parameters;
        /// <summary>SupportebrinoZasNames backing field.</summary>
        private List<BSupportebrinoZaNameXml> _SupportebrinoZaNames;

        #endregion
    }
}
