/*
 * Application object for the extension. Its constructor creates one extension that holds a
 * reference back to the application. It returns that extension, forwards text lookups to it, and
 * reports fixed version strings.
 */
using REX.Common;
using System;
using Autodesk.REX.Common;

namespace REX.DSteelConnColumnC
{
    public class Application : REXApplication
    {
        // Fields
        private SteelColumnConnections.SteelConnectionExtension m_Extension;

        // Methods
        public Application()
        {
            this.m_Extension = new SteelColumnConnections.SteelConnectionExtension(this);
        }

        public override REXExtension GetExtension()
        {
            return this.m_Extension;
        }

        public override string GetText(string Name)
        {
            return this.m_Extension.OnGetText(Name);
        }

        /// <summary>
        /// Version types not listed return an empty string.
        /// </summary>
        public override string GetVersion(REXVersionType Version)
        {
            switch (Version)
            {
                case Autodesk.REX.Common.REXVersionType.REX_VERSION_REX: 
                case Autodesk.REX.Common.REXVersionType.REX_VERSION_ROBOT: 
                case Autodesk.REX.Common.REXVersionType.REX_VERSION_SCIA: 
                    return "1.0";

                case Autodesk.REX.Common.REXVersionType.REX_VERSION_APP: 
                    return "1.1";

                case Autodesk.REX.Common.REXVersionType.REX_VERSION_CORE: 
                    return "1.5";
            }
            return "";
        }
    }
}
