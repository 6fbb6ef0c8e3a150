using System.Collections.Generic;
using System.Globalization;
using RebarMaterials;

namespace BarItems
{
    /// <summary>
    /// A bar size offered in the bar lists: its name, its key (the host bar type key), its
    /// diameter and the material layers it comes in.
    /// </summary>
    internal class BarItem
    {
        private string name;
        private string key;
        private double diameter;
        private readonly List<MaterialItem> layers = new List<MaterialItem>();

        public BarItem()
            : this("", "", null)
        {
        }

        public BarItem(string name, string key, MaterialItem material)
        {
            this.name = name ?? "";
            this.key = key ?? "";
            if (material != null)
            {
                diameter = material.GetBarBendDiameter();
                layers.Add(material);
            }
        }

        /// <summary>
        /// A bar size without material layers yet; AddMaterial adds them.
        /// </summary>
        public BarItem(string name, double diameter)
            : this(name, diameter, null)
        {
        }

        public BarItem(string name, double diameter, MaterialItem material)
            : this(name, name, material)
        {
            this.diameter = diameter;
        }

        public string GetName()
        {
            return name;
        }

        public string GetKey()
        {
            return key;
        }

        public string GetSizeName()
        {
            return name;
        }

        public double GetDiameter()
        {
            return diameter;
        }

        public void SetDiameter(double value)
        {
            diameter = value;
        }

        public string GetDiameterString()
        {
            return diameter.ToString(CultureInfo.InvariantCulture);
        }

        public double Length()
        {
            return diameter;
        }

        /// <summary>
        /// Bars of this size may not be laid closer than one diameter.
        /// </summary>
        public double GetMinimumSpacing()
        {
            return diameter;
        }

        public List<MaterialItem> Layers()
        {
            return layers;
        }

        public int LayerCount()
        {
            return layers.Count;
        }

        public MaterialItem GetLayer(int index)
        {
            return layers[index];
        }

        /// <summary>
        /// The names of the layers' bar entries, separated by semicolons.
        /// </summary>
        public string GetLayerList()
        {
            List<string> names = new List<string>();
            foreach (MaterialItem layer in layers)
                names.Add(layer.GetBar().GetName());
            return string.Join(";", names.ToArray());
        }

        public IEnumerable<MaterialItem> GetMaterials()
        {
            return layers;
        }

        public int GetMaterialCount()
        {
            return layers.Count;
        }

        public MaterialItem GetMaterial(int index)
        {
            return layers[index];
        }

        public int IndexOfMaterial(MaterialItem material)
        {
            return layers.IndexOf(material);
        }

        public void AddMaterial(MaterialItem material)
        {
            if (material != null && !layers.Contains(material))
                layers.Add(material);
        }
    }
}
