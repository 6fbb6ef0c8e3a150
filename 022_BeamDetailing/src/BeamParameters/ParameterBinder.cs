using System.Collections.Generic;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using CREXEditbox = Autodesk.REX.Controls.CREXEditbox;

namespace BeamParameters
{
    /// <summary>
    /// Binds the numbered edit boxes of an input page to the extension units: the page puts each
    /// box in a slot (Bind), then writes and reads values by slot in base units and sets the
    /// allowed range per slot. It reports a changed value (CellValueChanged, with the box text)
    /// and a box left after editing (CellEdited) by slot number.
    /// </summary>
    internal class ParameterBinder : UnitObjectManager
    {
        public delegate void CellValueChangedHandler(object sender, int index, string text);

        public delegate void CellEditedHandler(object sender, int index);

        private readonly CREXEditbox.EditBox[] boxes;

        public event CellValueChangedHandler CellValueChanged;

        public event CellEditedHandler CellEdited;

        public event CellValueChangedHandler ValueChanged
        {
            add { CellValueChanged += value; }
            remove { CellValueChanged -= value; }
        }

        public event CellEditedHandler Edited
        {
            add { CellEdited += value; }
            remove { CellEdited -= value; }
        }

        /// <summary>
        /// count is the number of slots; contextWork selects the unit context of the conversions.
        /// </summary>
        public ParameterBinder(REXExtension extension, int count, REXInterfaceType contextWork)
            : base(extension, contextWork)
        {
            boxes = new CREXEditbox.EditBox[count];
            ControlUnitObjectOk += OnUnitObjectOk;
            ControlUnitObjectLostFocus += OnUnitObjectLostFocus;
        }

        public void Bind(int index, CREXEditbox.EditBox box)
        {
            if (boxes[index] != null)
                RemoveUnitObject(boxes[index]);
            boxes[index] = box;
            if (box != null)
                AddUnitObject(box);
        }

        public void RegisterEditBox(int index, CREXEditbox.EditBox box)
        {
            Bind(index, box);
        }

        public void SetControl(int index, CREXEditbox.EditBox box)
        {
            Bind(index, box);
        }

        public void SetValue(int index, double value)
        {
            if (boxes[index] != null)
                SetDataBase(boxes[index], value);
        }

        public double GetValue(int index)
        {
            return boxes[index] == null ? 0.0 : GetDataBase(boxes[index]);
        }

        public double GetEditValue(CREXEditbox.EditBox box)
        {
            return GetDataBase(box);
        }

        public void SetText(int index, string text)
        {
            if (boxes[index] != null)
                SetDataText(boxes[index], text);
        }

        /// <summary>
        /// Sets the largest allowed value of the slot in base units; check switches the test on.
        /// </summary>
        public void SetMaxValue(int index, bool check, double value)
        {
            if (boxes[index] != null)
                SetBaseMaxValue(boxes[index], check, value);
        }

        /// <summary>
        /// Sets the smallest allowed value of the slot in base units; check switches the test on.
        /// </summary>
        public void SetMinValue(int index, bool check, double value)
        {
            if (boxes[index] != null)
                SetBaseMinValue(boxes[index], check, value);
        }

        public void SetLowerLimit(int index, bool check, double value)
        {
            SetMinValue(index, check, value);
        }

        /// <summary>
        /// Marks a slot whose value lies below its limit: the value itself becomes the smallest
        /// accepted one, so the box shows it as at the limit until the limit is set.
        /// </summary>
        public void MarkBelowLimit(int index, bool check, double value)
        {
            SetMinValue(index, check, value);
        }

        private void OnUnitObjectOk(IUnitObject unitObject)
        {
            int index = IndexOf(unitObject);
            if (index >= 0 && CellValueChanged != null)
                CellValueChanged(this, index, boxes[index].Text);
        }

        private void OnUnitObjectLostFocus(IUnitObject unitObject)
        {
            int index = IndexOf(unitObject);
            if (index >= 0 && CellEdited != null)
                CellEdited(this, index);
        }

        private int IndexOf(IUnitObject unitObject)
        {
            for (int i = 0; i < boxes.Length; i++)
            {
                if (ReferenceEquals(boxes[i], unitObject))
                    return i;
            }
            return -1;
        }
    }
}
