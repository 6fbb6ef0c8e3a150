using System;
using System.Collections.Generic;
using REX.ContentGenerator.Families;

namespace REX.ModelSynch.Data
{
    /// <summary>
    /// One layer of a wall or floor type: its thickness, whether it carries load, and its material.
    /// </summary>
    [Serializable]
    public class DataLayer
    {
        public double thickness;

        public bool IsStructural;

        public DataFamilyTypeMaterial MaterialFT = new DataFamilyTypeMaterial();

        public DataLayer(double thickness, bool isStructural)
        {
            this.thickness = thickness;
            IsStructural = isStructural;
        }
    }

    /// <summary>
    /// The layers of a wall or floor type, from the exterior (top) face inwards.
    /// </summary>
    [Serializable]
    public class DataLayerArray
    {
        private readonly List<DataLayer> m_layers = new List<DataLayer>();

        public void AddLayer(DataLayer layer)
        {
            m_layers.Add(layer);
        }

        public DataLayer GetLayer(int index)
        {
            return m_layers[index];
        }

        public int Size()
        {
            return m_layers.Count;
        }

        /// <summary>
        /// The first structural layer: its thickness, its material, its offset (the thickness of
        /// the layers before it) and its index in the array. False when no layer is structural.
        /// </summary>
        public bool GetStructuralLayer(out double thickness, out REXFamilyType_Material material, out double offset, out double index)
        {
            offset = 0.0;
            for (int i = 0; i < m_layers.Count; i++)
            {
                DataLayer layer = m_layers[i];
                if (layer != null && layer.IsStructural)
                {
                    thickness = layer.thickness;
                    material = layer.MaterialFT.ft;
                    index = i;
                    return true;
                }
                if (layer != null)
                    offset += layer.thickness;
            }
            thickness = 0.0;
            material = null;
            offset = 0.0;
            index = -1;
            return false;
        }
    }

    /// <summary>
    /// A wall or floor type of the reference model: a name and layers.
    /// </summary>
    [Serializable]
    public class DataHostObjAttributes
    {
        public string name = string.Empty;

        public DataLayerArray layerArr = new DataLayerArray();
    }

    [Serializable]
    public class DataWallType : DataHostObjAttributes
    {
    }

    [Serializable]
    public class DataFloorType : DataHostObjAttributes
    {
        /// <summary>
        /// The type is a foundation slab type.
        /// </summary>
        public bool IsFundation;
    }
}
