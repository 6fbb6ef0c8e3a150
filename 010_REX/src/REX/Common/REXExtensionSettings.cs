/*
 * Settings object tied to an extension: it is built from a context or from an extension's Context,
 * and LoadSettings loads the context settings stored under the extension's name. ThisExtension
 * must be set before LoadSettings is called, through the extension constructor or the property.
 */
using Autodesk.REX.Common;

namespace REX.Common
{
    public class REXExtensionSettings : REXExtensionBaseSettings, IREXThisExtension
    {
        private REXExtension m_Extension;

        /// <summary>
        /// Leaves m_Extension null; ThisExtension has to be assigned before LoadSettings.
        /// </summary>
        public REXExtensionSettings(REXContext Ctx)
            : base(Ctx)
        {
        }

        public REXExtensionSettings(REXExtension Ext)
            : base(Ext.Context)
        {
            m_Extension = Ext;
        }
        public override bool LoadSettings()
        {
            // Uses the extension's Name as the key for the stored context settings.
            return LoadContextSettings(ThisExtension.OnGetExtensionName(REXExtensionNameContext.Name));
        }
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
        public REXContext ThisContext
        {
            get
            {
                if (m_Extension != null)
                    return m_Extension.ThisApplication.Context2;
                else
                    return null;
            }
        }
    }
}
