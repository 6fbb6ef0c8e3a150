using System;
using REX.Common;
using SteelConnExtension;
using Autodesk.REX.Common;

namespace REX.DSteelConnTubeTruss
{
    /// <summary>
	/// The application.
	/// </summary>
    public class Application : REXApplication
    {
        /// <summary>
        /// Main instance of the application.
        /// </summary>
        private TubeTrussExtension m_Extension;

        /// <summary>
        /// Constructor.
        /// </summary>
        public Application()
            : base()
        {
            m_Extension = new TubeTrussExtension(this);
        }

        /// <summary>
        /// Returns the main instance of the application.
        /// </summary>
        /// <returns>The main instance of the application.</returns>
        public override REXExtension GetExtension()
        {
            return m_Extension;
        }

        /// <summary>
        /// Get the Version of the exstension
        /// </summary>
        public override string GetVersion(Autodesk.REX.Common.REXVersionType Version)
        {
            // VERSION_PREVIOUS and VERSION_NEXT give fixed strings separate from the current
            // version; any other value gives an empty string.
            switch (Version)
            {
                case REXVersionType.VERSION_CURRENT:
                case REXVersionType.VERSION_LAST:
                case REXVersionType.VERSION_FIRST:
                    return "1.0";
                case REXVersionType.VERSION_PREVIOUS:
                    return "1.1";
                case REXVersionType.VERSION_NEXT:
                    return "1.5";
            }
            return "";
        }

        /// <summary>
        /// Return values for texts
        /// </summary>
        public override string GetText(string Name)
        {
            return m_Extension.OnGetText(Name);
        }
    }
}
