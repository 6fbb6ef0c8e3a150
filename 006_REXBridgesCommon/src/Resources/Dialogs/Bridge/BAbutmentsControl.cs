using System.Windows.Forms;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Native;
using REX.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    /// <summary>Provides a user control base class containing
    /// the grid with bridge abutment properties.</summary>
    public class BAbutmentsControl :
        BElementsControl<BAbutment, Control>
    {
        #region Конструктор и деструктор

        /// <summary>Initializes a new instance of the class <see cref="BAbutmentsControl"/>
        /// with the parameter <paramref name="extension"/>.</summary>
        /// <param name="extension">The extension to assign to the property
        /// <see cref="BExtensionControl.Extension"/>.</param>
        public BAbutmentsControl(BExtension extension) : base(extension) { }

        #endregion

        #region Методы и события (обычные)

        #region Методы

        #region Методы (обычные)

        /// <summary>Creates a new control of type <see cref="BAbutmentControl"/> to
        /// represent the specified abutment.</summary>
        /// <param name="element">The abutment to be represented by the returned user control.</param>
        /// <returns>New element control.</returns>
        protected override IBElementControl<BAbutment> NewElementControl(BAbutment element)
        {
            // Each call makes a separate control bound to the given abutment; none are reused
            // between calls.
            return new BAbutmentControl() { Element = element };
        }

        #endregion

        #endregion

        #region Свойства

        #region Свойства (обычные)

        /// <summary>Gets the abutments.</summary>
        /// <value>The abutments.</value>
        public override BBindingList<BAbutment> Elements
        {
            // The cast throws InvalidCastException when the bridge does not implement
            // IBridgeWithAbutments, so this control is only usable for bridges with abutments. The
            // list is read from the bridge each time, so it follows a replaced collection.
            get { return ((IBridgeWithAbutments)Bridge).Abutments; }
        }

        #endregion

        #endregion

        #endregion
    }
}
