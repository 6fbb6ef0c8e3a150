using Autodesk.REX.Common;
using Autodesk.REX.Controls.Common;
using REX.Common;

namespace DimensionEditing
{
    /// <summary>
    /// The edit boxes of a page kept by number (0 to count - 1), each registered with the
    /// extension's DFM as a length in section-dimension units, so that values, limits and reads go
    /// through the number or the box alike. Numbers not registered are ignored on writes and
    /// read as 0. When the user has entered a valid value in one of the boxes, AfterResetData
    /// tells its number and the box's name.
    /// </summary>
    internal class DimensionManager
    {
        public delegate void ValueChangedHandler(object sender, int id, string key);

        public event ValueChangedHandler AfterResetData;

        private readonly REXExtension extension;
        private readonly IUnitObject[] items;
        private readonly REXInterfaceType product;

        public DimensionManager(REXExtension extension, int count, REXInterfaceType product)
        {
            this.extension = extension;
            this.items = new IUnitObject[count];
            this.product = product;
            extension.DFM.ControlUnitObjectOk += OnUnitObjectOk;
        }

        private void OnUnitObjectOk(IUnitObject box)
        {
            int index = System.Array.IndexOf(items, box);
            if (index < 0 || AfterResetData == null) return;
            System.Windows.Forms.Control control = box as System.Windows.Forms.Control;
            AfterResetData(this, index, control != null ? control.Name : "");
        }

        /// <summary>Registers the box under the number; a number out of range is ignored.</summary>
        public void AddUnitItem(int index, IUnitObject box)
        {
            if (index < 0 || index >= items.Length || box == null) return;
            items[index] = box;
            extension.DFM.AddUnitObject(box, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
        }

        private IUnitObject Item(int index)
        {
            return index >= 0 && index < items.Length ? items[index] : null;
        }

        public void SetDataBase(int index, double value)
        {
            SetDataBase(Item(index), value);
        }

        public void SetDataBase(IUnitObject box, double value)
        {
            if (box != null) extension.DFM.SetDataBase(box, value);
        }

        public double GetDataBase(int index)
        {
            return GetDataBase(Item(index));
        }

        public double GetDataBase(IUnitObject box)
        {
            return box == null ? 0.0 : extension.DFM.GetDataBase(box);
        }

        public void SetBaseMinValue(int index, bool check, double value)
        {
            SetBaseMinValue(Item(index), check, value);
        }

        public void SetBaseMinValue(IUnitObject box, bool check, double value)
        {
            if (box != null) extension.DFM.SetBaseMinValue(box, check, value);
        }

        public void SetBaseMaxValue(int index, bool check, double value)
        {
            SetBaseMaxValue(Item(index), check, value);
        }

        public void SetBaseMaxValue(IUnitObject box, bool check, double value)
        {
            if (box != null) extension.DFM.SetBaseMaxValue(box, check, value);
        }
    }
}
