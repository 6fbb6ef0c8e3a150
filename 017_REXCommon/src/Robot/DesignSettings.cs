// The engine's design settings of a reinforcement module (010 column, 014 spread footing,
// 022 beam): families of descriptions (e.g. "rebar"), each with one text per language, in metric
// and imperial form, read from the module's settings files.
using System.Collections.Generic;
using System.Xml;
using Autodesk.REX.Common;

namespace REX.Common.Robot.Design
{
    /// <summary>
    /// A text of a language: a template for metric and one for imperial units (callers replace
    /// %d by a number and %s by a name).
    /// </summary>
    public class DesignDescription
    {
        public string Metric = "";
        public string Imperial = "";
    }

    /// <summary>
    /// A language ("default" or a culture name such as "en-US") and its text.
    /// </summary>
    public class DesignLanguage
    {
        public string Name = "";
        public DesignDescription Description = new DesignDescription();
    }

    /// <summary>
    /// A named family of texts, one per language.
    /// </summary>
    public class DesignFamilly
    {
        public string Name = "";
        public List<DesignLanguage> Languages = new List<DesignLanguage>();
    }

    /// <summary>
    /// The families the settings files define.
    /// </summary>
    public class DesignFamilies
    {
        public List<DesignFamilly> Families = new List<DesignFamilly>();
    }

    /// <summary>
    /// The module's settings (its settings.xml files, as REXExtensionSettings loads them), with
    /// the design families they hold:
    /// &lt;design&gt;&lt;family name="rebar"&gt;&lt;language name="default" metric="..." imperial="..."/&gt;&lt;/family&gt;&lt;/design&gt;
    /// With no file, or no design node, LoadSettings succeeds and Families stays empty.
    /// </summary>
    public class DesignSettings : REXExtensionSettings
    {
        public DesignFamilies Families = new DesignFamilies();

        public DesignSettings(REXExtension Ext)
            : base(Ext)
        {
        }

        public override bool LoadSettings()
        {
            Families.Families.Clear();
            return base.LoadSettings();
        }

        public override bool OnParse(XmlNode Node)
        {
            if (Node.Name != "design")
                return true;
            foreach (XmlNode familyNode in Node.ChildNodes)
            {
                if (familyNode.Name != "family")
                    continue;
                DesignFamilly family = new DesignFamilly();
                family.Name = REXXMLHelper.GetAttributeAsString(familyNode, "name");
                foreach (XmlNode languageNode in familyNode.ChildNodes)
                {
                    if (languageNode.Name != "language")
                        continue;
                    DesignLanguage language = new DesignLanguage();
                    language.Name = REXXMLHelper.GetAttributeAsString(languageNode, "name");
                    language.Description.Metric = REXXMLHelper.GetAttributeAsString(languageNode, "metric");
                    language.Description.Imperial = REXXMLHelper.GetAttributeAsString(languageNode, "imperial");
                    family.Languages.Add(language);
                }
                Families.Families.Add(family);
            }
            return true;
        }
    }
}
