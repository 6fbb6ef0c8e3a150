using System;

namespace REX.Bridges.Common.Bridge.Interfaces
{
    /// <summary>
    /// The type of a data changed in BridgeElements, that implements IBElementWithFirst.
    /// </summary>
    public enum BrinoZaDataChangeType
    {
        /// <summary>
        /// A BParameter has changed.
        /// </summary>
        Parameter,
        /// <summary>
        /// A category has changed.
        /// </summary>
        Category,
        /// <summary>
        /// The RevitMass family name has changed.
        /// </summary>
        FamilyName,
        /// <summary>
        /// The RevitMass family type name has changed.
        /// </summary>
        FamilyTypeName,
    }
    /// <summary>
    /// An interface for bridge elements that implements multi-copy Create functionality.
    ///<para>Multiple Create functionality is used in groups of similar bridge elements that are connected to each other.</para>
    ///<para>A typical example of such group is a girder group consisting of three girders. These girders are copied from
    ///the frist element in a group. When the user makes changes to the first element it will be Updated in the
    ///Revit document and all copied elements will also be updated.</para>
    /// </summary>
    public interface IBElementWithFirst
    {
        /// <summary>
        /// Gets or sets a value indicating whether the BElement is the first element in a group.
        /// </summary>
        Boolean IsFirst { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether the BElement copies its values from the first element in a group.
        /// </summary>
        Boolean CopyFromFirst { get; set; }
        /// <summary>
        /// A BElementWithFirst can recieve a custom event handler.
        /// </summary>
        event BrinoZaDataChangedEventHandler BrinoZaDataChanged;
        /// <summary>
        /// Gets or sets an <see cref="IBElementWithFirst"/> that uses the same binding.
        /// </summary>
        IBElementWithFirst FirstElement { get; set; }
        /// <summary>
        /// Copy all local values from the first element from the binding.
        /// </summary>
        void CopyDataFromFirst();
        /// <summary>
        /// Gets this bridge instance.
        /// </summary>
        BElement ThisElement { get; }
    }
}
