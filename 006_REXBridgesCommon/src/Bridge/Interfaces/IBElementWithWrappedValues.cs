using System;
using System.Collections.Generic;
using System.Drawing;
using REX.Bridges.Common.Collections;

namespace REX.Bridges.Common.Bridge.Interfaces
{
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositions.
    /// </summary>
    public interface IBridgeWithAbutments
    {
        /// <summary>
        /// A BAbutmentsCollectionType to synchronize the relative positions
        /// of the Abutments with positions of the others BridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<BAbutment> Abutments { get; }
        // get this local value to return an image for the category UI elements
        Image GetAbutmentCategoryImage(BAbutment abutment);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositionsandGirders.
    /// </summary>
    public interface IBridgeWithBarriers
    {
        /// <summary>
        /// A BBarriersCollectionType to synchronize the relative positions
        /// of the Barriers with positions of the others IBridgeWithSyncronizedComponentPositionsandGirders.
        /// </summary>
        BElements<BMassBarrier> Barriers { get; }
        // get this local value to return an image for the category UI elements
        Image GetBarrierCategoryImage(BMassBarrier barrier);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositions.
    /// </summary>
    public interface IBridgeWithBearings
    {
        /// <summary>
        /// A BBearingsCollectionType to synchronize the relative positions
        /// of the bearings with positions of the others IBridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<BBearings> Bearings { get; }
        // get this local value to return an image for the category UI elements
        Image GetBearingsCategoryImage(BBearings bearings);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositions.
    /// </summary>
    public interface IBridgeWithBearings2
    {
        /// <summary>
        /// A BBearingGroupCollectionType to synchronize the relative positions
        /// of the BearingGroups with positions of the others IBridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<REX.Bridges.Common.Bridge.BBearingGroup> BearingGroups { get; }
        // get this local value to return an image for the category UI elements
        Image GetBearingsCategoryImage(BBearingGroup bearings);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositionsandGirders.
    /// </summary>
    public interface IBridgeWithDecks
    {
        /// <summary>
        /// A BDecksCollectionType to synchronize the relative positions
        /// of the Decks with positions of the others IBridgeWithSyncronizedComponentPositionsandGirders.
        /// </summary>
        BElements<BMassDeck> Decks { get; }
        // get this local value to return an image for the category UI elements
        Image GetDeckCategoryImage(BMassDeck deck);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositionsandGirders.
    /// </summary>
    public interface IBridgeWithGirders
    {
        /// <summary>
        /// A BGirderSetRewrapperCollection to synchronize the relative positions
        /// of the Girders with positions of the others IBridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<BGirderSet> GirderGroups { get; }
        // get this local value to return an image for the category UI elements
        Image GetGirdersCategoryImage(BGirderGroupView GirderGroupView);
        /// <summary>
        /// A BGirderSetRewrapperCollection to synchronize the relative positions
        /// of the Girders with positions of the others IBridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<BGirderGroupView> GirderGroupViews { get; }
        /// <summary>
        /// A BGirderSetRewrapperCollection to synchronize the relative positions
        /// of the Girders with positions of the others IBridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<BGirdersTypeView> GirderTypeViews { get; }
        // get this local value to return an image for the category UI elements
        Image GetGirdersCategoryImage(BGirdersTypeView girderTypeView);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositions.
    /// </summary>
    public interface IBridgeWithHaunches
    {
        /// <summary>
        /// A BHaunchSetRewrapperCollection to synchronize the relative positions
        /// of the Haunches with positions of the others IBridgeWithSyncronizedComponentPositions.
        /// </summary>
        BElements<BHaunchSet> HaunchSets { get; }
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositions.
    /// </summary>
    public interface IBridgeWithPiers
    {
        /// <summary>
        /// A BPiersCollectionType to be syncronized with positions
        /// of the other IBridgeWithSyncronizedComponentPositions collections.
        /// </summary>
        BElements<BPier> Piers { get; }
        /// <summary>
        /// Adds a new pier.
        /// </summary>
        /// <returns></returns>
        BPier AddPier();
        /// <summary>
        /// Inserts a new pier at the given position.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        void InsertPier(Int32 index);
        /// <summary>
        /// Removes a pier.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        void RemovePier(Int32 index);
        /// <summary>
        /// Removes piers.
        /// </summary>
        /// <param name="indices">The expanded node indices.</param>
        /// <returns></returns>
        void RemovePiers(List<Int32> indices);
        /// <summary>
        /// Puts the piers in ascending order and sets the first and last elements depending on the configuration.
        /// </summary>
        void ArrangePiers();
        /// <summary>
        /// Clears the piers.
        /// </summary>
        /// <returns></returns>
        void ClearPiers();
        // get this local value to return an image for the category UI elements
        Image GetPierCategoryImage(BPier pier);
    }
    /// <summary>
    /// Provides a way to connection this element with IBridgeWithSyncronizedReletivePositionsandGirders.
    /// </summary>
    public interface IBridgeWithRoadways
    {
        /// <summary>
        /// A BRoadwaysCollectionType to synchronize the relative positions
        /// of the Roadways with positions of the others IBridgeWithSyncronizedComponentPositionsandGirders.
        /// </summary>
        /// <returns></returns>
        BElements<BMassRoadway> Roadways { get; }
        // get this local value to return an image for the category UI elements
        Image GetRoadwayCategoryImage(BMassRoadway roadway);
    }
}
