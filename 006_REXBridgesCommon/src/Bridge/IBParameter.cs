using System;
using System.Windows.Forms;
using System.ComponentModel;
using Autodesk.REX.Core;
using REX.Common;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Resources;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Bridge.Context;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Provides a common interface for BElement parameters.
    /// <seealso cref="IBExtensionChildObject"/>
    /// <seealso cref="BParameterEditType"/>
    /// <seealso cref="BElement"/>
    /// <seealso cref="Controls.BParameterCell"/>
    /// <seealso cref="BParameterSlope"/>
    /// <seealso cref="BParameter"/>
    /// </summary>
    public interface IBParameter : IBExtensionChildObject, IComparable
    {
        /// <summary>
        /// Gets a common control to display and edit the BParameter.
        /// </summary>
        /// <returns></returns>
        Control GetControl();
        /// <summary>
        /// Gets a value that represents the BParameter name used in the Bridge context and the BParameterDialog.
        /// </summary>
        String BridgeName { get; }
        /// <summary>
        /// Gets the parent BElement.
        /// </summary>
        BElement Element { get; }
        /// <summary>
        /// Gets a EnumUnits which represents current units of the value.
        /// </summary>
        REXUnits.EnumUnits EnumUnits { get; }
        /// <summary>
        /// Occurs when the value of the ErrorText property changes.
        /// </summary>
        event EventHandler ErrorTextChanged;
        /// <summary>
        /// Gets the error messages.
        /// </summary>
        String ErrorText { get; }
        /// <summary>
        /// Add some error message.
        /// </summary>
        void AddErrorText(String text);
        /// <summary>
        /// Gets or sets a value indicating whether the parameter is locked.
        /// </summary>
        Boolean ReadOnly { get; set; }
        /// <summary>
        /// Occurs when the value of the ReadOnly property changes.
        /// </summary>
        event EventHandler ReadOnlyChanged;
        /// <summary>
        /// Gets or sets a String representing the value of the BParameter.
        /// </summary>
        String Text { get; set; }
        /// <summary>
        /// Gets the tooltip that describes the BParameter.
        /// </summary>
        String ToolTipText { get; }
        /// <summary>
        /// Occurs when the TransactionEnded method is called.
        /// </summary>
        event EventHandler TransactionEnded;
        /// <summary>
        /// Gets a String representing the unit symbol.
        /// </summary>
        String Symbol { get; }
        /// <summary>
        /// Occurs when the value of the Value property changes.
        /// </summary>
        event EventHandler ValueChanged;
        /// <summary>
        /// Gets or sets a Double representing the value of the BParameter.
        /// </summary>
        Double Value { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether the parameter is visible.
        /// </summary>
        Boolean Visible { get; set; }
        /// <summary>
        /// Occurs when the value of the Visible property changes.
        /// </summary>
        event EventHandler VisibleChanged;
        /// <summary>
        /// Gets a value indicating the control(s) that should be used to display/edit the parameter's value.
        /// </summary>
        BParameterEditType EditType { get; }
        /// <summary>
        /// Gets or sets the user-specified name of the group that this parameter is associated with.
        ///<para>No value to set a NoneGroup; DoesNotExist to set a RowGroup; Number to set a GridGroup; start-end to set a RangeGroup; Letter to set a GridGroup2.</para>
        /// <seealso cref="ParameterGroup"/>
        /// </summary>
        String GroupName { get; set; }
        /// <summary>
        /// Gets this group's summary header, available when more than two parameters are added to the group.
        /// </summary>
        String GroupText { get; }
        /// <summary>
        /// Gets a formatted value that is correctly displayed based on group type.
        /// </summary>
        String DisplayFormattedValue { get; }
        /// <summary>
        /// Gets or sets the parameter's name.
        /// </summary>
        new String Name { get; set; }
        /// <summary>
        /// Gets a value indicating whether the control(s) can be refresh from units context.
        /// </summary>
        Boolean RefreshFromContext { get; }
        /// <summary>
        /// Gets a unit type value.
        /// </summary>
        Utilities.BType<Geometry.IBUnit> UnitType { get; }
        /// <summary>
        /// Resets value of Revit undo is performed.
        /// </summary>
        void ResetUndoValue();
        /// <summary>
        /// Enumerates all the validation controls used for UI elements validateion.
        /// </summary>
        UserValidation UserValidation { get; }
        /// <summary>
        /// Gets or sets a value indicating whether the parameter is used or not in Revit document.
        /// When mass checked, is will recieve IBParameterRevitMass or derived instance.
        /// </summary>
        Boolean Mass { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether the parameter is included in XML document.
        /// When RevitXml checked, is will recieve IBParameterRevitXml or derived instance.
        /// </summary>
        Boolean RevitXml { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether the parameter is used in cross-setcion.
        /// </summary>
        Boolean CrossSection { get; set; }
    }
}
