// REX.ContentGenerator (the program's own content generator): family types. A family type is a host
// neutral form of a type of the BIM host (a FamilySymbol, a Material, a RebarBarType, a RebarHookType):
// the family and type names it has there, its category and its description.
using System;
using System.Collections.Generic;

namespace REX.ContentGenerator.Families
{
    /// <summary>
    /// A family type: names, category, element kind, material kind and description.
    /// </summary>
    [Serializable]
    public class REXFamilyType
    {
        public REXFamilyType() { }

        public REXFamilyType(ECategoryType category)
        {
            CategoryType = category;
        }

        /// <summary>The copy constructor: names and kinds are copied, the description is cloned.</summary>
        public REXFamilyType(REXFamilyType source)
        {
            if (source == null) return;
            FamilyName = source.FamilyName;
            TypeName = source.TypeName;
            CategoryType = source.CategoryType;
            ElementType = source.ElementType;
            Material = source.Material;
            Element = source.Element;
            if (source.Description != null) SetDescription(source.Description.Clone());
        }

        /// <summary>The family's name in the host.</summary>
        public string FamilyName = string.Empty;

        /// <summary>The type's name in the host.</summary>
        public string TypeName = string.Empty;

        public ECategoryType CategoryType;

        public EElementType ElementType;

        public EMaterial Material;

        [NonSerialized]
        private Autodesk.Revit.DB.Element m_element;

        /// <summary>The host element the family type was read from or made as; null until then.</summary>
        public Autodesk.Revit.DB.Element Element { get { return m_element; } set { m_element = value; } }

        /// <summary>What the family type stands for; each kind of family type has its own description.</summary>
        public virtual REXDescription Description { get { return null; } }

        /// <summary>Replaces the description (one of the kind that the family type holds).</summary>
        protected virtual void SetDescription(REXDescription description) { }

        public override string ToString() { return FamilyName + " : " + TypeName; }
    }

    /// <summary>
    /// A family type with a description of the given kind in Parameters.
    /// </summary>
    [Serializable]
    public class REXFamilyType<TDescription> : REXFamilyType where TDescription : REXDescription, new()
    {
        public REXFamilyType() { }

        public REXFamilyType(ECategoryType category) : base(category) { }

        public REXFamilyType(REXFamilyType source) : base(source) { }

        public TDescription Parameters = new TDescription();

        public override REXDescription Description { get { return Parameters; } }

        protected override void SetDescription(REXDescription description)
        {
            TDescription d = description as TDescription;
            if (d != null) Parameters = d;
        }
    }

    /// <summary>
    /// A section of a beam, column or brace: from the database (REXFamilyType_DBSection) or
    /// parametric (REXFamilyType_ParamSection).
    /// </summary>
    [Serializable]
    public class REXFamilyType_Section : REXFamilyType
    {
        public REXFamilyType_Section() { CategoryType = ECategoryType.Section; }

        public REXFamilyType_Section(REXFamilyType source) : base(source) { }
    }

    /// <summary>A section from the section database.</summary>
    [Serializable]
    public class REXFamilyType_DBSection : REXFamilyType_Section
    {
        public REXFamilyType_DBSection() { CategoryType = ECategoryType.Section; }

        public REXFamilyType_DBSection(REXFamilyType source) : base(source) { }

        public REXSectionDBDescription Parameters = new REXSectionDBDescription();

        public override REXDescription Description { get { return Parameters; } }

        /// <summary>0 when the other is the same section of the same database (names compared without blanks and case).</summary>
        public int CompareTo(object other)
        {
            REXFamilyType_DBSection o = other as REXFamilyType_DBSection;
            if (o == null) return 1;
            int c = string.CompareOrdinal(ContentDatabase.Normalize(Parameters.DBName), ContentDatabase.Normalize(o.Parameters.DBName));
            return c != 0 ? c : string.CompareOrdinal(ContentDatabase.Normalize(Parameters.GetName()), ContentDatabase.Normalize(o.Parameters.GetName()));
        }

        protected override void SetDescription(REXDescription description)
        {
            REXSectionDBDescription d = description as REXSectionDBDescription;
            if (d != null) Parameters = d;
        }
    }

    /// <summary>A parametric section: shape and dimensions.</summary>
    [Serializable]
    public class REXFamilyType_ParamSection : REXFamilyType_Section
    {
        public REXFamilyType_ParamSection() { CategoryType = ECategoryType.Profile; }

        public REXFamilyType_ParamSection(REXFamilyType source) : base(source) { }

        public REXSectionParamDescription Parameters = new REXSectionParamDescription();

        public override REXDescription Description { get { return Parameters; } }

        protected override void SetDescription(REXDescription description)
        {
            REXSectionParamDescription d = description as REXSectionParamDescription;
            if (d != null) Parameters = d;
        }
    }

    /// <summary>A material.</summary>
    [Serializable]
    public class REXFamilyType_Material : REXFamilyType<REXMaterialDBDescription>
    {
        public REXFamilyType_Material() : base(ECategoryType.Material) { }

        public REXFamilyType_Material(REXFamilyType source) : base(source) { }
    }

    /// <summary>
    /// A bolt of the bolt database: its symbol (e.g. "M16"), diameter and head sizes.
    /// </summary>
    [Serializable]
    public class REXBoltDescription : REXDBDescription
    {
        public string Symbol = string.Empty;
        public double Diameter;
        public double HeadDiag;
        public double HeadHeight;

        public override string GetName() { return Symbol; }
    }

    /// <summary>
    /// A bolt class (grade) of the bolt database: its symbol (e.g. "8.8") and strengths.
    /// </summary>
    [Serializable]
    public class REXBoltClassDescription : REXDBDescription
    {
        public string Symbol = string.Empty;
        public double Fy;
        public double Fu;

        public override string GetName() { return Symbol; }
    }

    [Serializable]
    public class REXFamilyType_Bolt : REXFamilyType<REXBoltDescription>
    {
        public REXFamilyType_Bolt() : base(ECategoryType.Bolts) { }
    }

    [Serializable]
    public class REXFamilyType_BoltClass : REXFamilyType<REXBoltClassDescription>
    {
        public REXFamilyType_BoltClass() : base(ECategoryType.BoltClass) { }
    }

    /// <summary>A rebar bar type.</summary>
    [Serializable]
    public class REXFamilyType_RebarBarType : REXFamilyType<REXRebarBarTypeDescription>
    {
        public REXFamilyType_RebarBarType() : base(ECategoryType.RebarBarType) { ElementType = EElementType.Rebar; Material = EMaterial.Reinforcement; }

        public REXFamilyType_RebarBarType(REXFamilyType source) : base(source) { }
    }

    /// <summary>A rebar hook type.</summary>
    [Serializable]
    public class REXFamilyType_RebarHook : REXFamilyType<REXRebarHookDescription>
    {
        public REXFamilyType_RebarHook() : base(ECategoryType.CT_REBARHOOK) { }

        public REXFamilyType_RebarHook(REXFamilyType source) : base(source) { }
    }

    /// <summary>
    /// A label of the analysis program that a section stands for: its name and the family type found for it.
    /// </summary>
    [Serializable]
    public class REXLabelDescription : REXDescription
    {
        public string Name = string.Empty;
        public REXFamilyType LabelFamilyDescription;
    }

    [Serializable]
    public class REXFamilyType_Label : REXFamilyType<REXLabelDescription>
    {
        public REXFamilyType_Label() { }

        public REXFamilyType_Label(ECategoryType category, string name) : base(category)
        {
            Parameters.Name = name ?? string.Empty;
            TypeName = Parameters.Name;
        }
    }
}
