// Stand-in for the BIM host's API: Autodesk.Revit.DB.Material, the old structural material kinds
// (MaterialSteel, MaterialConcrete) and the document's material list.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Autodesk.Revit.DB
{
    public enum MaterialBehaviourType { Isotropic, Orthotropic }

    public class Material : Element
    {
        public Color Color { get; set; } = new Color(127, 127, 127); // a material the user gave no colour shows grey
        public int Transparency { get; set; }
        public int Smoothness { get; set; }
        public int Shininess { get; set; }

        /// <summary>A copy of the material under a new name, added to the same document.</summary>
        public Material Duplicate(string name)
        {
            Material copy = (Material)MemberwiseClone();
            copy.Document = null;
            copy.Id = null;
            copy.UniqueId = Guid.NewGuid().ToString();
            copy.CopyParametersFrom(this);
            copy.Name = name;
            return Document == null ? copy : Document.AddElement(copy);
        }
    }

    /// <summary>A material with the structural properties of the old API.</summary>
    public class MaterialStructural : Material
    {
        public MaterialBehaviourType Behavior { get; set; }
        public double PoissonModulusX { get; set; }
        public double ThermalExpansionCoefficientX { get; set; }
        public double UnitWeight { get; set; }
    }

    public class MaterialSteel : MaterialStructural
    {
        public double ReductionFactor { get; set; }
    }

    public class MaterialConcrete : MaterialStructural
    {
    }

    /// <summary>The materials of a document.</summary>
    public class Materials : IEnumerable
    {
        private readonly Document m_document;

        internal Materials(Document document) { m_document = document; }

        private IEnumerable<Material> All()
        {
            foreach (Element e in m_document.AllElements)
                if (e is Material) yield return (Material)e;
        }

        public int Size { get { int n = 0; foreach (Material m in All()) n++; return n; } }

        public Material get_Item(string name)
        {
            foreach (Material m in All()) if (m.Name == name) return m;
            return null;
        }

        public MaterialConcrete AddConcrete(string name) { return m_document.AddElement(new MaterialConcrete { Name = name }); }

        public MaterialSteel AddSteel(string name) { return m_document.AddElement(new MaterialSteel { Name = name }); }

        public IEnumerator GetEnumerator() { return All().GetEnumerator(); }
    }
}
