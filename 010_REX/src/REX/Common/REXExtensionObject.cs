using System;
using Autodesk.REX.Common;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXToolbox;

namespace REX.Common
{
    /// <summary>
    /// Generic extension class. This object is a standard extension base class and provides some basic extension handling.
    /// </summary>
    public class REXExtensionObject : IREXThisExtension
    {
        /// <summary>
        /// Underlying attribute for extensions property.
        /// </summary>
        private REXExtension m_Extension;
        /// <summary>
        /// Default constructor.
        /// </summary>
        /// <param name="Extension">extension object context</param>
        public REXExtensionObject(REXExtension Extension)
        {
            // The extension may be null; every derived property below falls back to null, Unknown
            // or None in that case.
            m_Extension = Extension;
        }
        /// <summary>
        /// Implementation of "this" in this context.
        /// </summary>
        public REXExtension ThisExtension
        {
            get
            {
                return m_Extension;
            }
            set
            {
                m_Extension = value;
            }
        }
        /// <summary>
        /// Unique application object.
        /// </summary>
        public REXApplication ThisApplication
        {
            get
            {
                if (m_Extension != null)
                    return m_Extension.ThisApplication;
                else
                    return null;
            }
        }
        /// <summary>
        /// Returns the current context.
        /// </summary>
        public REXContext ThisContext
        {
            get
            {
                // Only the extension is null-checked; a non-null extension whose ThisApplication
                // is null throws here instead of returning null.
                if (m_Extension != null)
                    return m_Extension.ThisApplication.Context2;
                else
                    return null;
            }
        }
        /// <summary>
        /// Returns the Common/REXInterfaceType from Context. Use to compare simply different basic products. 
        /// </summary>
        public REXInterfaceType ThisProduct
        {
            get
            {
                // Unknown is returned when no extension is set, so product comparisons work before
                // the extension is attached.
                if (ThisContext != null)
                    return ThisContext.Product.Type;
                else
                    return REXInterfaceType.Unknown;
            }
        }
        /// <summary>
        /// Shortcut to ThisExtension.ExtensionContext.Control.StandardRunContext. 
        /// </summary>
        public REXExtensionContext.REXStandardRunContext ThisRunContext
        {
            get
            {
                // None is returned while no extension is attached; the chain past ExtensionContext
                // is not null-checked.
                if (ThisExtension != null)
                    return ThisExtension.ExtensionContext.Control.StandardRunContext;
                else
                    return REXExtensionContext.REXStandardRunContext.None;
            }
        }
    }
}
