using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;

namespace FootingReinforcement
{
    /// <summary>
    /// Keeps the extension's pages in step: a page bound to the extension is redrawn when another
    /// page reports a change (the stirrup pictures follow the geometry and back).
    /// </summary>
    internal static class ControlBinder
    {
        private static readonly Dictionary<REXExtension, List<Control>> pages = new Dictionary<REXExtension, List<Control>>();

        public static void Bind(REXExtension extension, Control page)
        {
            List<Control> list;
            if (!pages.TryGetValue(extension, out list))
            {
                list = new List<Control>();
                pages[extension] = list;
            }
            if (!list.Contains(page)) list.Add(page);
        }

        public static void Attach(REXExtension extension, Control page)
        {
            Bind(extension, page);
        }

        /// <summary>
        /// The page changed: the stirrup variant is recomputed and the other pages are redrawn.
        /// </summary>
        public static void Notify(RexExtensions.FootingSpreadExtension2 extension, Control source)
        {
            extension.GetReinforcementSync().Update();
            List<Control> list;
            if (!pages.TryGetValue(extension, out list)) return;
            foreach (Control page in list)
                if (page != source && !page.IsDisposed) page.Invalidate(true);
        }
    }

    /// <summary>
    /// Binds a page's edit boxes to named or numbered values in base units through the
    /// extension's unit manager, with their limits.
    /// </summary>
    internal class ParameterBinder
    {
        public delegate void ValueChangedHandler(object sender, int index, string name);
        public delegate void ValueResetHandler(object sender, int index);

        /// <summary>
        /// A bound value was changed on the page (slot index, or -1, and name, or "").
        /// </summary>
        public event ValueChangedHandler ValueChanged;

        /// <summary>
        /// A value was set back by the program (slot index, or -1).
        /// </summary>
        public event ValueResetHandler ValueReset;

        private readonly REXExtension extension;
        private readonly IUnitObject[] slots;
        private readonly Dictionary<string, IUnitObject> named = new Dictionary<string, IUnitObject>();
        private readonly REXInterfaceType product;

        public ParameterBinder(REXExtension extension, int count, REXInterfaceType product)
        {
            this.extension = extension;
            this.product = product;
            slots = new IUnitObject[count];
        }

        public void RegisterControl(int slot, IUnitObject control)
        {
            slots[slot] = control;
            Watch(control, slot, "");
        }

        /// <summary>
        /// Binds the edit box to the named value, in the unit its Tag names.
        /// </summary>
        public void Bind(IUnitObject control, string name)
        {
            named[name] = control;
            extension.DFM.AddUnitObject(control);
            Watch(control, -1, name);
        }

        private void Watch(IUnitObject control, int slot, string name)
        {
            Control c = control as Control;
            if (c == null) return;
            c.TextChanged += delegate(object sender, EventArgs e)
            {
                if (ValueChanged != null) ValueChanged(this, slot, name);
            };
        }

        private void Reset(int slot)
        {
            if (ValueReset != null) ValueReset(this, slot);
        }

        public void SetValue(int slot, double value)
        {
            if (slots[slot] != null) extension.DFM.SetDataBase(slots[slot], value);
            Reset(slot);
        }

        public void SetText(int slot, string text)
        {
            if (slots[slot] != null) extension.DFM.SetDataText(slots[slot], text);
        }

        public void SetValue(string name, double value)
        {
            IUnitObject control;
            if (named.TryGetValue(name, out control)) extension.DFM.SetDataBase(control, value);
        }

        public double GetValue(string name)
        {
            IUnitObject control;
            return named.TryGetValue(name, out control) ? extension.DFM.GetDataBase(control) : 0.0;
        }

        public void SetMaxValue(string name, bool check, double value)
        {
            IUnitObject control;
            if (named.TryGetValue(name, out control)) extension.DFM.SetBaseMaxValue(control, check, value);
        }

        public void SetMinValue(string name, bool check, double value)
        {
            IUnitObject control;
            if (named.TryGetValue(name, out control)) extension.DFM.SetBaseMinValue(control, check, value);
        }
    }
}
