using System.Drawing;
using System.Runtime.Serialization;
using System;

namespace REX.Bridges.Common.Bridge.Revit
{
    /// <summary>Contains Revit bridge data.</summary>
    [Serializable]
    public class BFamilyRevitData : ISerializable
    {

        #region Constructors
        /// <inheritdoc />
        public BFamilyRevitData()
        { }

        /// <inheritdoc />
        public BFamilyRevitData(Image image, String xmlFile, String localizedXmlFile, String localizationCultureName)
        {
            Image = image;
            XmlFile = xmlFile;
            LocalizedXmlFile = localizedXmlFile;
            LocalizationCultureName = localizationCultureName;
        }

        /// <inheritdoc />
        protected BFamilyRevitData(SerializationInfo info, StreamingContext context)
        {
            // Deserialized field names must match the constants used in GetObjectData; the order
            // of reads does not matter.
            Image = info.GetValue(ImageName, typeof(Image)) as Image;
            XmlFile = info.GetString(XmlFileName);
            LocalizedXmlFile = info.GetString(LocalizedXmlFileName);
            LocalizationCultureName = info.GetString(LocalizationCultureNameName);
            ProfileFamily = info.GetValue(ProfileFamilyName, typeof(Byte[])) as Byte[];
        }

        #endregion
        #region Methods

        /// <inheritdoc />
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue(ImageName, Image);
            info.AddValue(LocalizationCultureNameName, LocalizationCultureName);
            info.AddValue(LocalizedXmlFileName, LocalizedXmlFile);
            info.AddValue(XmlFileName, XmlFile);
            // The getter is used, so a null profile family is stored as an empty array.
            info.AddValue(ProfileFamilyName, ProfileFamily);
        }


        #endregion
        #region Properties

        /// <summary>Gets or sets the image.</summary>
        /// <value>The image.</value>
        public virtual Image Image
        {
            get { return _Image; }
            set { _Image = value; }
        }

        /// <summary>Gets or sets the localization culture name.</summary>
        /// <value>The localization culture name.</value>
        public virtual String LocalizationCultureName
        {
            get { return _LocalizationCultureName; }
            set { _LocalizationCultureName = value; }
        }

        /// <summary>Gets or sets localized XML file (data).</summary>
        /// <value>The localized XML file.</value>
        public virtual String LocalizedXmlFile
        {
            get { return _LocalizedXmlFile; }
            set { _LocalizedXmlFile = value; }
        }

        /// <summary>Gets or sets the profile family.</summary>
        /// <value>The profile family.</value>
        public virtual Byte[] ProfileFamily
        {
            get
            {
                // Callers never get null; an unset value reads as a shared empty array.
                if (_ProfileFamily == null)
                {
                    // This is one static instance shared by all objects, so it must not be written
                    // to.
                    return ProfileFamilyEmpty;
                }
                return _ProfileFamily;
            }
            set { _ProfileFamily = value; }
        }

        /// <summary>Gets or sets the XML file (data).</summary>
        /// <value>The XML file.</value>
        public virtual String XmlFile
        {
            get { return _XmlFile; }
            set { _XmlFile = value; }
        }

        #endregion

        #region Fields
        /// <summary>Name of image node for serialization.</summary>
        protected const String ImageName = "Image";
        /// <summary>Name of localization culture name node for serialization.</summary>
        protected const String LocalizationCultureNameName = "LocalizationCultureName";
        /// <summary>Name of localized XML file node for serialization.</summary>
        protected const String LocalizedXmlFileName = "LocalizedXmlFile";
        /// <summary>Name of profile family node for serialization.</summary>
        protected const String ProfileFamilyName = "ProfileFamily";
        /// <summary>Name of XML file node for serialization.</summary>
        protected const String XmlFileName = "XmlFile";

        /// <summary>Image backing field.</summary>
        private Image _Image;
        /// <summary>LocalizationCultureName backing field.</summary>
        private String _LocalizationCultureName;
        /// <summary>LocalizedXmlFile backing field.</summary>
        private String _LocalizedXmlFile;
        /// <summary>ProfileFamily backing field.</summary>
        private Byte[] _ProfileFamily;
        /// <summary>Empty array of profile family.</summary>
        protected static readonly Byte[] ProfileFamilyEmpty = new Byte[0];
        /// <summary>XmlFile backing field.</summary>
        private String _XmlFile;

        #endregion
    }
}
